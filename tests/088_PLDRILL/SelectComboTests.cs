using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace PLDRILL.Tests
{
    // The select list hands back which of the given IDs the user checked.
    public class SelectComboTests
    {
        [Fact]
        public void CheckedRowsStayWithTheirIDsAfterAHeaderClickSorts()
        {
            var form = new frmSelectCombo();
            bool multi = true;
            object defaults = new object[] { true, false, false };
            form.Build(new object[] { "3", "1", "2" }, new object[] { "Three", "One", "Two" }, new object[] { "C3", "C1", "C2" }, "Select", "Name", "ID", "Code", ref multi, ref defaults);

            // the list is on screen and the user clicks the ID column header
            _ = form.lstSelect.Handle;
            typeof(ListView).GetMethod("OnColumnClick", BindingFlags.Instance | BindingFlags.NonPublic)
                .Invoke(form.lstSelect, new object[] { new ColumnClickEventArgs(0) });

            Assert.Equal(new object[] { true, false, false }, (object[])form.MultiSelectedOptions);
        }
    }
}

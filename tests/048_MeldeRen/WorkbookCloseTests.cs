using System.Linq;
using Microsoft.Office.Interop.Excel;
using Xunit;

namespace MeldeRen.Tests
{
    /// <summary>Excel closes a workbook though the add-in's BeforeClose handler fails (here it stops at its WPF form).</summary>
    public class WorkbookCloseTests
    {
        [Fact]
        public void Closing_a_workbook_closes_it_while_the_add_in_is_loaded()
        {
            var books = Host.AddIn.Application.Workbooks;
            var wb = books.Add();
            wb.Close(false);
            Assert.DoesNotContain(wb, books.Cast<Workbook>());
        }
    }
}

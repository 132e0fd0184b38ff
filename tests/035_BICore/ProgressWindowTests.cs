using System.Linq;
using System.Windows.Forms;
using BICore;
using Xunit;

// The progress window an attended run opens, behind the integration check (CoreStart).
public class ProgressWindowTests
{
    [Fact]
    public void AnAttendedRunOpensItsProgressWindowWithItsAnimation()
    {
        using (CoreStart.Start())
        {
            modMain.GSesh.set_Item("ShowExecTimings", 0);
            modIxsaNixAdmin.gblnUnattendedExec = false;
            object parent = null;
            CShellUIInfo ui = null;
            frmExecute form = modPLGUI.SetInterActiveGUI(ref parent, ref ui, "Sales", true);
            Assert.True(form.Visible);
            Assert.EndsWith("/Images/marquee_progress_bar.gif", form.BelraTorGIF1.Filename);
            Assert.Single(form.lstExplore.Columns);
            form.Close();
        }
    }

    // An attended query shows a row for each step; a row is marked done once the next step
    // arrives, the first row too.
    [Fact]
    public void EachStepIsMarkedDoneOnceTheNextArrives()
    {
        using (var repo = CoreStart.Start())
        {
            modMain.GSesh.set_Item("ShowExecTimings", 0);
            modMain.GSesh.set_Item("ProfileExec", 0);
            modIxsaNixAdmin.gblnUnattendedExec = false;
            var exec = new CXLentExec { Interative = true };
            string[] keys = null;
            exec.Complete += () => keys = Application.OpenForms.OfType<frmExecute>().Last().lstExplore.Items.Cast<ListViewItem>().Select(i => i.ImageKey).ToArray();
            int max = -1;
            PLLIB.IBrowsable report = null;
            exec.Exec(repo.ConnectionString, "SELECT 1", false, -1, ref max, ref report);
            Assert.True(keys.Length > 2);
            Assert.All(keys.Take(keys.Length - 1), k => Assert.Equal("DONE", k));
        }
    }
}

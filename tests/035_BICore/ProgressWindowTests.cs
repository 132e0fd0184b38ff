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
}

using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using BICore;
using Xunit;

// The administrator's window as a user works it: its ribbon, a connection type saved to a file,
// and the DSN picker.
public class AdminWindowTests
{
    static IEnumerable<Control> All(Control c) => c.Controls.Cast<Control>().SelectMany(x => new[] { x }.Concat(All(x)));

    // Runs what a user does while the windows the code opens are answered on each idle turn.
    static void While(EventHandler answer, Action act)
    {
        Application.Idle += answer;
        try { act(); }
        finally { Application.Idle -= answer; }
    }

    static IEnumerable<Form> Shown(string type) => Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.GetType().Name == type).ToList();

    // The report manager builds its ribbon when first shown, in place of the old menu bar; its
    // Copy button copies the report, which then pastes into another folder.
    [Fact]
    public void RibbonIsShownAndItsCopyRuns()
    {
        using (var repo = CoreStart.Start())
        {
            var frm = ExplorerTests.Open(repo, false);
            Application.DoEvents();
            Assert.False(frm.MainMenu1.Visible);
            var copy = All(frm.CommandBars).OfType<ToolStrip>().SelectMany(s => s.Items.Cast<ToolStripItem>()).First(i => i.Visible && i.Text == frm.CommandBars.FindControl(null, 3019, null, true).Caption);
            ExplorerTests.ExpandAll(frm, 2);
            ExplorerTests.Click(frm, "Monthly Ledger");
            frm.ActiveControl = frm.lstExplore;
            copy.PerformClick();
            ExplorerTests.Click(frm, "Sales");
            frm.mnuPaste_Click(null, EventArgs.Empty);
            Assert.Equal(4L, Convert.ToInt64(repo.Scalar("SELECT count(*) FROM report")));
            frm.Dispose();
        }
    }

    // A connection type's update script saved under the name chosen in the Save dialog.
    [Fact]
    public void ConnectionTypeScriptIsSavedUnderTheChosenName()
    {
        using (var repo = CoreStart.Start())
        {
            var frm = ExplorerTests.Open(repo, true);
            ExplorerTests.ExpandAll(frm, 1);
            ExplorerTests.Click(frm, "ODBC Data Source");
            string file = Path.Combine(Path.GetTempPath(), "odbc-" + Guid.NewGuid().ToString("N") + ".pup");
            While((s, e) =>
            {
                foreach (Form d in Shown("DialogForm"))
                {
                    All(d).OfType<ComboBox>().First(c => c.Visible && c.DropDownStyle == ComboBoxStyle.DropDown).Text = file;
                    ((Button)d.AcceptButton).PerformClick();
                }
            }, () => frm.mnuCustomItem_Click(new ToolStripMenuItem { Tag = "MakePUPFile" }, EventArgs.Empty));
            Assert.Contains("INSERT INTO connection_type", File.ReadAllText(file));
            File.Delete(file);
            frm.Dispose();
        }
    }

    // DSNs picked from the driver manager's list: the picker shows each by name and the choice
    // comes back.
    [Fact]
    public void DsnPickerReturnsTheChosenSource()
    {
        using (CoreStart.Start())
        {
            string ini = Path.Combine(Path.GetTempPath(), "odbc-" + Guid.NewGuid().ToString("N") + ".ini");
            File.WriteAllText(ini, "[SalesDSN]\nDriver=SQLite3\nDatabase=sales.db\n\n[StockDSN]\nDriver=SQLite3\nDatabase=stock.db\n");
            string old = Environment.GetEnvironmentVariable("ODBCINI");
            Environment.SetEnvironmentVariable("ODBCINI", ini);
            List<string> shown = null;
            try
            {
                object parent = null, picked = null;
                While((s, e) =>
                {
                    foreach (frmPicker p in Shown("frmPicker"))
                    {
                        shown = p.lvwSelect.Items.Cast<ListViewItem>().Select(i => i.Text).ToList();
                        p.lvwSelect.Items.Cast<ListViewItem>().First(i => i.Text == "StockDSN").Selected = true;
                        p.cmdOk.PerformClick();
                    }
                }, () => picked = modDSN.UserSelectDSN(false, "", 6000, 4000, ref parent));
                Assert.Equal(new[] { "SalesDSN", "StockDSN" }, shown);
                Assert.Equal("StockDSN", picked);
            }
            finally { Environment.SetEnvironmentVariable("ODBCINI", old); File.Delete(ini); }
        }
    }
}

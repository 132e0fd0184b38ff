using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Data.Odbc;
using System.Windows.Forms;
using BICore;
using Xunit;

// The administrator's window as a user works it: its ribbon, a connection type saved to a file,
// the DSN picker and the join tool of a container.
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

    // A Graphical Join container opens the join tool in the property panel: both tables picked,
    // a field of one dropped on a field of the other, Apply stores the model and the container's
    // SQL joins the two tables.
    [Fact]
    public void JoinToolJoinsTwoTablesOfAContainer()
    {
        using (var repo = CoreStart.Start())
        {
            string db = Path.Combine(Path.GetTempPath(), "join-" + Guid.NewGuid().ToString("N") + ".db");
            using (var cn = new OdbcConnection("Driver=SQLite3;Database=" + db))
            {
                cn.Open();
                new OdbcCommand("CREATE TABLE customers (id INTEGER, name VARCHAR(20))", cn).ExecuteNonQuery();
                new OdbcCommand("CREATE TABLE invoices (id INTEGER, customer_id INTEGER, amount INTEGER)", cn).ExecuteNonQuery();
            }
            var frm = ExplorerTests.Open(repo, true);
            repo.Scalar("UPDATE connection_type SET format = 'Driver=SQLite3;Database=%CAT%', sql_standard_id = 1 WHERE id = 1");
            repo.Scalar("UPDATE connection_info SET catalog = '" + db + "', server = '', uid = '', pwd = '' WHERE id = 1");
            repo.Scalar("INSERT INTO container (id, name, connection_info_id, source, is_join) VALUES (3, 'Customer invoices', 1, '', 3)");
            ExplorerTests.ExpandAll(frm, 3);
            ExplorerTests.Click(frm, "Customer invoices");
            While((s, e) =>
            {
                foreach (Form p in Shown("frmPicker"))
                {
                    foreach (ListViewItem i in ((ListView)p.Controls.Find("lvwSelect", true)[0]).Items) i.Checked = true;
                    ((Button)p.Controls.Find("cmdOk", true)[0]).PerformClick();
                }
            }, () => frm.mnuCustomItem_Click(new ToolStripMenuItem { Tag = "JoinTool" }, EventArgs.Empty));

            var join = frm.fraEdit.Controls.OfType<Form>().Single();
            var tables = (Microsoft.VisualBasic.Compatibility.VB6.ListViewArray)join.GetType().GetProperty("lvwTable").GetValue(join);
            ListView Table(string name) { for (var t = tables.GetEnumerator(); t.MoveNext();) if ((string)((ListView)t.Current).Tag == name) return (ListView)t.Current; return null; }
            ListViewItem Field(ListView t, string name) => t.Items.Cast<ListViewItem>().First(i => i.Text == name);
            ListView customers = Table("customers"), invoices = Table("invoices");
            // What the drop of customers.id on invoices.customer_id calls, as an inner join.
            var addJoin = join.GetType().GetMethod("AddJoin");
            addJoin.Invoke(join, new object[] { (int)tables.GetIndex(customers), Field(customers, "id"), (int)tables.GetIndex(invoices), Field(invoices, "customer_id"), Enum.Parse(addJoin.GetParameters()[4].ParameterType, "eInner") });
            ((Button)join.GetType().GetProperty("cmdApply").GetValue(join)).PerformClick();

            string model = (string)repo.Scalar("SELECT source FROM container WHERE id = 3");
            Assert.Equal("customers, invoices WHERE customers.id = invoices.customer_id", new GALVALIO.CJoinTool().TranslateToSQL(model, 1));
            frm.Dispose();
        }
    }

    // The window's backstage page makes no window of its own while it is built (Mono shows such
    // a window over the administrator's); the File button shows the page inside the window.
    [Fact]
    public void BackstagePageShowsOnlyUnderTheFileButton()
    {
        using (var repo = CoreStart.Start())
        {
            var frm = ExplorerTests.Open(repo, true);
            var page = (Form)typeof(frmIxsaNixAdmin).GetField("frmBackStageView", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(frm);
            Assert.False(page.IsHandleCreated);
            All(frm.CommandBars).OfType<ToolStrip>().SelectMany(s => s.Items.Cast<ToolStripItem>()).First(i => i is ToolStripDropDownButton && i.Visible).PerformClick();
            var shown = All(frm).OfType<pageBackstage>().Single(p => p.Visible);
            var area = shown.Parent.Bounds;
            shown.MoveFileTabUp();
            Assert.Equal(area, shown.Parent.Bounds);
            frm.Dispose();
        }
    }

    // A connection type's property window hides its menus but keeps the Window menu and its
    // Cascade item.
    [Fact]
    public void PropertyWindowKeepsTheWindowMenu()
    {
        using (var repo = CoreStart.Start())
        {
            var frm = ExplorerTests.Open(repo, true);
            ExplorerTests.ExpandAll(frm, 1);
            ExplorerTests.Click(frm, "ODBC Data Source");
            frm.mnuProperties_Click(null, EventArgs.Empty);
            Application.DoEvents();
            var prop = Application.OpenForms.OfType<frmIxsaNixAdmin>().Single(f => f.Mode == frmIxsaNixAdmin.enumModes.ePropertyView);
            Assert.True(prop.mnuWindow.Available && prop.mnuWCascade.Available);
            Assert.False(prop.mnuFile.Available);
            prop.Dispose();
            frm.Dispose();
        }
    }
}

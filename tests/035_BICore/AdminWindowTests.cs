using System;
using System.Collections.Generic;
using System.Data.Odbc;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using BICore;
using Xunit;

// The administrator's window as a user works it: its ribbon, the join tool of a container, a
// connection type saved to a file, and the DSN picker.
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

    // The report manager builds its ribbon on first showing; its Copy and Paste buttons copy a
    // report into another folder.
    [Fact]
    public void RibbonCopyAndPasteRunTheirCommands()
    {
        using (var repo = CoreStart.Start())
        {
            var frm = ExplorerTests.Open(repo, false);
            frm.Show();
            Application.DoEvents();
            var strips = All(frm).OfType<ToolStrip>().ToList();
            ToolStripItem Button(int id) => strips.SelectMany(s => s.Items.Cast<ToolStripItem>()).First(i => i.Text == frm.CommandBars.FindControl(null, id, null, true).Caption);
            Assert.False(frm.MainMenu1.Visible);
            ExplorerTests.ExpandAll(frm, 2);

            ExplorerTests.Click(frm, "Monthly Ledger");
            frm.ActiveControl = frm.lstExplore;
            Button(4012).PerformClick();
            ExplorerTests.Click(frm, "Sales");
            Button(4014).PerformClick();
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

    // The join tool opens from a graphical-join container in the property editor; two tables of
    // its connection are picked and joined, and Apply keeps the join as the container's source.
    [Fact]
    public void JoinToolJoinsTwoTablesOfTheContainersConnection()
    {
        using (var repo = CoreStart.Start())
        {
            string src = Path.Combine(Path.GetTempPath(), "shop-" + Guid.NewGuid().ToString("N") + ".db");
            using (var cn = new OdbcConnection("Driver=SQLite3;Database=" + src))
            {
                cn.Open();
                foreach (var s in new[] { "CREATE TABLE customers (id INTEGER, name VARCHAR(20))", "CREATE TABLE orders (id INTEGER, customer_id INTEGER, amount INTEGER)" })
                    new OdbcCommand(s, cn).ExecuteNonQuery();
            }
            var frm = ExplorerTests.Open(repo, true);
            repo.Scalar("INSERT INTO connection_type (id, name, format, sql_standard_id) VALUES (3, 'SQLite', 'Driver=SQLite3;Database=%CAT%', 1)");
            repo.Scalar("INSERT INTO connection_info (id, name, connection_type_id, catalog, server, uid, pwd) VALUES (3, 'Shop', 3, '" + src + "', '', '', '')");
            repo.Scalar("INSERT INTO container (id, name, connection_info_id, source, is_join) VALUES (3, 'Orders by customer', 3, '', 3)");
            frm.Show();
            ExplorerTests.ExpandAll(frm, 3);
            ExplorerTests.Click(frm, "Orders by customer");

            Form join = null;
            While((s, e) =>
            {
                foreach (Form p in Shown("frmPicker"))
                {
                    var list = All(p).OfType<ListView>().First(l => l.Visible);
                    foreach (ListViewItem i in list.Items) i.Checked = i.Selected = true;
                    ((Button)All(p).First(c => c.Name == "cmdOk")).PerformClick();
                }
            }, () => All(frm).OfType<Button>().First(b => b.Text == "Graphical Join Tool").PerformClick());
            join = All(frm.fraEdit).OfType<Form>().First();
            var tables = All(join).OfType<ListView>().Where(l => l.Columns.Count > 0 && (l.Columns[0].Text == "customers" || l.Columns[0].Text == "orders")).ToList();
            Assert.Equal(2, tables.Count);
            // What a field dropped on a field of another table does.
            var add = join.GetType().GetMethod("AddJoin");
            var customers = tables.First(t => t.Columns[0].Text == "customers"); var orders = tables.First(t => t.Columns[0].Text == "orders");
            int Index(ListView t) => (int)join.GetType().GetMethod("FindTableID", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(join, new object[] { t.Columns[0].Text });
            add.Invoke(join, new object[] { Index(orders), orders.Items.Cast<ListViewItem>().First(i => i.Text == "customer_id"), Index(customers), customers.Items.Cast<ListViewItem>().First(i => i.Text == "id"), Enum.ToObject(add.GetParameters()[4].ParameterType, 1) });
            ((Button)All(join).First(c => c.Name == "cmdApply")).PerformClick();

            string source = Convert.ToString(repo.Scalar("SELECT source FROM container WHERE id = 3"));
            Assert.Contains("orders:<:>:customer_id:<:>:customers:<:>:id", source);
            frm.Dispose();
            File.Delete(src);
        }
    }
}

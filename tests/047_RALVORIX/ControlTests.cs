using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.Odbc;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using RALVORIX;
using Xunit;

namespace ALTest
{
    // An entity the explorer creates from a node tag: "ALTest.Folder.<n>" has n Items below it.
    public class Folder : ALLIB.ALInheritableBase
    {
        public override string Name => "Folder " + UniqueIdentifier;
        public override IEnumerable Children =>
            Enumerable.Range(1, Convert.ToInt32(UniqueIdentifier)).Select(i => new Item { UniqueIdentifier = i.ToString() }).ToList();
    }

    public class Item : ALLIB.ALInheritableBase, ALLIB.IACustomMethods
    {
        public static readonly List<string> Calls = new List<string>();
        public override string Name => "Item " + UniqueIdentifier;
        public Array MethodCallList => new[] { "Refresh", "Archive" };
        public Array MethodDescList => new[] { "Refresh the item", "Archive the item" };
        public void ExecMethod(string MethodName) { lock (Calls) Calls.Add(MethodName + ":" + UniqueIdentifier); }
    }

    // "ALTest.Store.<n>" lists one Item named after the connection string it was read with.
    public class Store : ALLIB.ALInheritableBase
    {
        public override string Name => "Store " + UniqueIdentifier;
        public override IEnumerable Children => new[] { new Item { UniqueIdentifier = ConnectionString } };
    }

    public class Broken : ALLIB.ALInheritableBase, ALLIB.IACustomMethods
    {
        public override string Name => "Broken";
        public Array MethodCallList => new[] { "Archive" };
        public Array MethodDescList => new[] { "Archive the item" };
        public void ExecMethod(string MethodName) { throw new InvalidOperationException("Archive failed"); }
    }

    // A record with one plain text field, edited in the properties panel.
    public class Region : ALLIB.ALInheritableBase, ALLIB.IAEditable
    {
        public override string Name => "Region";
        public FENVELIN.CFieldPropertyMap[] EditFields => new FENVELIN.CFieldPropertyMap[] {
            new FENVELIN.CFieldPropertyMapExtended("region_name", "RegionName", FENVELIN.FieldTypeEnum.eString) };
        public object ValueField(string PropertyName) => "North";
        public void Update(FENVELIN.CFieldPropertyMap[] Fields) { }
    }
}

namespace RALVORIX.Tests
{
    public class ControlTests
    {
        [Theory]
        [InlineData("ALTest.Folder.3", "ALTest.Folder", "3")]
        [InlineData("a.b.c.d", "a.b", "c.d")]
        public void TreeIdentifierSplitsAtSecondDot(string tag, string classId, string uniqueId)
        {
            var id = new CTreeObjIdentifier(tag);
            Assert.Equal(classId, id.ClassID);
            Assert.Equal(uniqueId, id.UniqueID);
        }

        [Fact]
        public void TreeIdentifierWithOneDotHasNoClass()
        {
            Assert.ThrowsAny<ArgumentException>(() => new CTreeObjIdentifier("Folder.3").ClassID);
        }

        [Fact]
        public void ExplorerTreeListsChildrenAndRunsCustomMethod()
        {
            // The worker reports back through this thread's message loop, as in the program.
            System.Threading.SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
            using (var form = new Form())
            {
                var explorer = new ucExplorer();
                var jobs = new Panel { Visible = false };
                form.Controls.Add(explorer);
                form.Controls.Add(jobs);
                form.Show();
                explorer.AddRootNode("ALTest.Folder.2");
                var tree = explorer.tvwExplore;
                Assert.Equal("Folder 2", tree.Nodes[0].Text);

                tree.SelectedNode = tree.Nodes[0];
                explorer.tvwExploreRefresh();
                Assert.Equal(new[] { "Item 1", "Item 2" }, tree.Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text));

                tree.SelectedNode = tree.Nodes[0].Nodes[1];
                var menu = explorer.mnuCustomMethods.Items.Cast<ToolStripItem>().ToList();
                Assert.Equal(new[] { "Refresh the item", "Archive the item" }, menu.Select(i => i.Text));
                menu[0].PerformClick();
                Assert.Contains("Refresh:2", ALTest.Item.Calls);

                // In the background the method runs on a worker, and the job tree shows its outcome.
                explorer.ExecMethodsAsynchronously = true;
                explorer.ThreadManageControlContainer = jobs;
                menu[1].PerformClick();
                var job = jobs.Controls.OfType<ucThreadManage>().Single().Tree.Nodes.Cast<TreeNode>().Last();
                for (int i = 0; i < 200 && job.Nodes.Count == 0; i++) { Application.DoEvents(); System.Threading.Thread.Sleep(10); }
                Assert.Equal("Archive", job.Text);
                Assert.Equal("Completed", job.Nodes[0].Text);
                Assert.True(jobs.Visible);
                Assert.Contains("Archive:2", ALTest.Item.Calls);
            }
        }

        [Fact]
        public void ExplorerRefreshReadsWithTheConnectionString()
        {
            using (var form = new Form())
            {
                var explorer = new ucExplorer { ConnectionString = "repo1" };
                form.Controls.Add(explorer);
                form.Show();
                explorer.AddRootNode("ALTest.Store.1");
                var tree = explorer.tvwExplore;
                tree.SelectedNode = tree.Nodes[0];
                explorer.tvwExploreRefresh();
                Assert.Equal("Item repo1", tree.Nodes[0].Nodes[0].Text);
            }
        }

        [Fact]
        public void BackgroundMethodWindowComesBackAfterItWasClosed()
        {
            System.Threading.SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
            using (var form = new Form())
            {
                var explorer = new ucExplorer { ExecMethodsAsynchronously = true };
                form.Controls.Add(explorer);
                form.Show();
                explorer.AddRootNode("ALTest.Folder.1");
                var tree = explorer.tvwExplore;
                tree.SelectedNode = tree.Nodes[0];
                explorer.tvwExploreRefresh();
                tree.SelectedNode = tree.Nodes[0].Nodes[0];
                var archive = explorer.mnuCustomMethods.Items[1];
                Func<Form> host = () => Application.OpenForms.OfType<Form>().SingleOrDefault(f => f.Controls.OfType<ucThreadManage>().Any());

                archive.PerformClick();
                host().Close();
                archive.PerformClick();
                var again = host();
                Assert.NotNull(again);
                try
                {
                    Assert.True(again.Visible);
                    var job = again.Controls.OfType<ucThreadManage>().Single().Tree.Nodes.Cast<TreeNode>().Last();
                    for (int i = 0; i < 200 && job.Nodes.Count == 0; i++) { Application.DoEvents(); System.Threading.Thread.Sleep(10); }
                    Assert.Equal("Completed", job.Nodes[0].Text);
                }
                finally { again.Close(); }
            }
        }

        [Fact]
        public void EachBackgroundJobReportsItsOwnOutcome()
        {
            var jobs = new ucThreadManage();
            var failing = jobs.Tree.Nodes.Add("Archive");
            var passing = jobs.Tree.Nodes.Add("Archive");
            object worker1 = new object(), worker2 = new object();
            var work1 = new System.ComponentModel.DoWorkEventArgs(new object[] { new ALTest.Broken(), "ExecMethod", "Archive", failing });
            var work2 = new System.ComponentModel.DoWorkEventArgs(new object[] { new ALTest.Item { UniqueIdentifier = "7" }, "ExecMethod", "Archive", passing });
            // The second job runs before the first one's completion is handled.
            jobs.BackgroundWorker_DoWork(worker1, work1);
            jobs.BackgroundWorker_DoWork(worker2, work2);
            jobs.BackgroundWorker_RunWorkerCompleted(worker1, new System.ComponentModel.RunWorkerCompletedEventArgs(work1.Result, null, false));
            jobs.BackgroundWorker_RunWorkerCompleted(worker2, new System.ComponentModel.RunWorkerCompletedEventArgs(work2.Result, null, false));
            Assert.Equal("Archive failed", failing.Nodes[0].Text);
            Assert.Equal("Completed", passing.Nodes[0].Text);
        }

        [Fact]
        public void EntityEditorCancelClosesItsWindow()
        {
            var form = new Form();
            var editor = new ucDataEntityEditor();
            var cancel = new Button();
            editor.Controls.Add(cancel);
            form.Controls.Add(editor);
            form.Show();
            editor.CancelButtonHandler(cancel, EventArgs.Empty);
            Assert.True(form.IsDisposed);
        }

        [Fact]
        public void PropertiesShowTheStoredTextAndDropTheOldEditors()
        {
            using (var form = new Form())
            {
                var panel = new ucProperties();
                form.Controls.Add(panel);
                form.Show();
                panel.EditObject = new ALTest.Region();
                var first = panel.Controls.OfType<TextBox>().Single();
                Assert.Equal("North", first.Text);
                panel.EditObject = new ALTest.Region();
                Assert.True(first.IsDisposed);
            }
        }

        [Fact]
        public void DatePickerCancelKeepsThePreviousDate()
        {
            var picker = new ucALSelectDate("From Date");
            picker.MyValue = "15 Jan 2020";
            var timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                var dlg = Application.OpenForms.OfType<frmPickDate>().FirstOrDefault();
                if (dlg == null) return;
                timer.Stop();
                dlg.MonthCalendar1.SetDate(new DateTime(2024, 3, 1));
                dlg.Close();
            };
            timer.Start();
            picker.SelectData();
            Assert.Equal("15 Jan 2020", picker.MyValue);
        }

        [Fact]
        public void UnknownEntityClassIsNotCreated()
        {
            Assert.ThrowsAny<Exception>(() => modNETEntityInterface.GetAEntityObject("ALTest.Nothing", "1", ""));
        }

        [Fact]
        public void EnterCheckAndPasswordControlsKeepTheirValues()
        {
            var text = new ucALEnterText("Number of Years", "5");
            var check = new ucALCheck("Drop table");
            var pwd = new ucALEnterPassword("Password", "secret");
            Assert.Equal("5", text.MyValue);
            Assert.True(text.MyDataChanged);
            Assert.False(check.MyValue);
            check.MyValue = true;
            Assert.Equal(true, check.Value);
            Assert.True(check.MyDataChanged);
            Assert.Equal("secret", pwd.MyValue);
            Assert.True(pwd.TextBox1.UseSystemPasswordChar);
        }

        [Fact]
        public void DatePickerReturnsTheChosenDay()
        {
            var picker = new ucALSelectDate("From Date");
            var timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                var dlg = Application.OpenForms.OfType<frmPickDate>().FirstOrDefault();
                if (dlg == null) return;
                timer.Stop();
                var day = new DateTime(2024, 3, 1);
                dlg.MonthCalendar1.SetDate(day);
                // A click on a day raises DateSelected, which closes the calendar.
                typeof(MonthCalendar).GetMethod("OnDateSelected", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
                    .Invoke(dlg.MonthCalendar1, new object[] { new DateRangeEventArgs(day, day) });
            };
            timer.Start();
            picker.SelectData();
            Assert.Equal(new DateTime(2024, 3, 1).ToString("dd MMM yyyy"), picker.MyValue);
        }

        [Fact]
        public void JoinerLoadsTablesAndRoundTripsJoins()
        {
            string db = Path.Combine(Path.GetTempPath(), "joiner_" + Guid.NewGuid().ToString("N") + ".db");
            string conn = "Driver=SQLite3;Database=" + db;
            try
            {
                using (var c = new OdbcConnection(conn))
                {
                    c.Open();
                    foreach (var sql in new[] { "CREATE TABLE customers (id INTEGER, name TEXT)", "CREATE TABLE orders (id INTEGER, cust_id INTEGER, total REAL)" })
                        using (var cmd = new OdbcCommand(sql, c)) cmd.ExecuteNonQuery();
                }
                using (var form = new Form())
                {
                    var joiner = new ucJoiner(0, false);
                    form.Controls.Add(joiner);
                    form.Show();
                    joiner.SetJoinSource(conn);
                    var names = joiner.pnlHolder.Controls.OfType<ucJoinableEntity>().Select(e => e.EntityName).OrderBy(n => n).ToList();
                    Assert.Equal(new[] { "customers", "orders" }, names);

                    string persisted = "1:<:>:orders:<:>:cust_id:<:>:customers:<:>:id:<:>:0:<:>:0:<:>:1:<:>:150:<:>:0:<:>:120:<:>:120";
                    joiner.DePersist(persisted);
                    string text = joiner.PersistJoinString();
                    var fields = text.Split(new[] { ucJoiner.PERSIST_FIELD_DELIMITER }, StringSplitOptions.None);
                    // The right table was saved further right, so the join comes back reversed.
                    Assert.Equal(new[] { "1", "customers", "id", "orders", "cust_id" }, fields.Take(5));
                }
            }
            finally { File.Delete(db); }
        }
    }
}

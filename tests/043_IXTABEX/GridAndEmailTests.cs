using System;
using System.Data.Odbc;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using FENVELIN;
using Xunit;
using Outlook = Microsoft.Office.Interop.Outlook;

// The window tests share one display connection: they run one after another.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace IXTABEX.Tests
{
    // A holiday row as 023 keeps them: one table, one entity per row.
    public class Holiday : CDataEntity
    {
        public Holiday(string connectionString) : base("holiday", "id", "Id", connectionString) { }
        public string Name { get; set; }
        public int Month { get; set; }
        protected override void SetFieldPropertyMappings()
        {
            AddFieldPropertyMap("name", "Name", CData.SQLFormatEnum.cString);
            AddFieldPropertyMap("month", "Month", CData.SQLFormatEnum.cNumeric);
        }
        protected override void SetForeignObjectExposers() { }
        protected override void SetChildObjectExposers() { }
        public override object GetNewInstance() => new Holiday(ConnectionString);
        public override object SetMasterRelationShip(object masterRelation) => null;
        public override void AddChild(object obj) { }
    }

    public class GridAndEmailTests
    {
        static object Scalar(string conn, string sql)
        {
            using (var c = new OdbcConnection(conn))
            {
                c.Open();
                using (var cmd = new OdbcCommand(sql, c)) return cmd.ExecuteScalar();
            }
        }

        // Two holidays in a new database, shown in a grid that saves when asked; the body runs while
        // the grid is shown and gets the database's connection string.
        static void WithHolidayGrid(Action<UcDataGrid, string> body)
        {
            string db = Path.Combine(Path.GetTempPath(), "grid_" + Guid.NewGuid().ToString("N") + ".db");
            string conn = "Driver=SQLite3;Database=" + db;
            try
            {
                Scalar(conn, "CREATE TABLE holiday (id INTEGER PRIMARY KEY, name VARCHAR(50), month INTEGER)");
                new Holiday(conn) { Name = "New Year", Month = 1 }.Save();
                new Holiday(conn) { Name = "Christmas", Month = 12 }.Save();
                using (var form = new Form())
                {
                    var grid = new UcDataGrid { Dock = DockStyle.Fill };
                    form.Controls.Add(grid);
                    form.Show();
                    grid.Datasource = new Holiday(conn);
                    grid.SaveMode = UcDataGrid.SaveModeType.AtSaveMethodCall;
                    grid.AddColumn("Name", "", 180, "", UcDataGrid.ColumnDataType.ValTypeString, false);
                    grid.AddColumn("Month", "Month", 100, "1", UcDataGrid.ColumnDataType.ValTypeInteger, false);
                    grid.RenderGrid();
                    body(grid, conn);
                }
            }
            finally { File.Delete(db); }
        }

        [Fact]
        public void DataGridShowsRowsAndSavesEdits()
        {
            WithHolidayGrid((grid, conn) =>
            {
                Assert.Equal(2, grid.RowCount);
                Assert.Equal(new[] { "New Year", "Christmas" }, new[] { grid.GetCellValue(0, 0), grid.GetCellValue(1, 0) });

                grid.SetCellValue(1, 1, "11.6");   // an integer column rounds what is typed
                Assert.Equal("12", grid.GetCellValue(1, 1));
                grid.SetCellValue(0, 0, "New Year's Day");
                grid.AddRow();
                grid.SetCellValue(2, 0, "Easter");
                grid.SetCellValue(2, 1, "April");  // not a number: falls back to 0
                Assert.Equal("0", grid.GetCellValue(2, 1));
                Assert.Equal(0L, Convert.ToInt64(Scalar(conn, "select count(*) from holiday where name = 'Easter'")));
                grid.SaveGrid();
                Assert.Equal("New Year's Day", Scalar(conn, "select name from holiday where month = 1"));
                Assert.Equal(0L, Convert.ToInt64(Scalar(conn, "select month from holiday where name = 'Easter'")));
                Assert.Equal(3L, Convert.ToInt64(Scalar(conn, "select count(*) from holiday")));
            });
        }

        [Fact]
        public void DataGridKeepsEachRowWithItsEntityAfterSortAndDelete()
        {
            WithHolidayGrid((grid, conn) =>
            {
                // The user sorts by name, as a click on the column header does.
                var view = grid.Controls.OfType<DataGridView>().Single();
                view.Sort(view.Columns[0], System.ComponentModel.ListSortDirection.Ascending);
                Assert.Equal("Christmas", grid.GetCellValue(0, 0));
                grid.SetCellValue(0, 1, "11");
                grid.DeleteRecord(1);
                Assert.Equal(1, grid.RowCount);
                grid.SaveGrid();
                Assert.Equal(1L, Convert.ToInt64(Scalar(conn, "select count(*) from holiday")));
                Assert.Equal(11L, Convert.ToInt64(Scalar(conn, "select month from holiday where id = 2 and name = 'Christmas'")));
            });
        }

        [Fact]
        public void EmailControlBuildsAndSendsTheMessage()
        {
            string report = Path.Combine(Path.GetTempPath(), "report_" + Guid.NewGuid().ToString("N") + ".txt");
            File.WriteAllText(report, "Sales by month\n");
            string zip = Path.ChangeExtension(report, ".zip");
            try
            {
                // The worker reports back through this thread's message loop, as in the program.
                System.Threading.SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
                var email = UcEmail.ShowOnForm("Send Report", 600, 350);
                var form = email.ParentForm;
                for (int i = 0; i < 300 && !email.Button_Send.Enabled; i++) { Application.DoEvents(); System.Threading.Thread.Sleep(10); }
                Assert.Equal("Send", email.Button_Send.Text);
                email.AddAttachment(report, "Sales report");
                email.Textbox_To.Text = "finance@example.com";
                email.Textbox_Subject.Text = "Monthly sales";
                var body = email.Textbox_Body;
                body.Text = "Hello\nTotals attached";
                body.Select(0, 5);
                body.SelectionFont = new System.Drawing.Font(body.Font, System.Drawing.FontStyle.Bold);

                var timer = new Timer { Interval = 100 };
                string shown = null;
                timer.Tick += (s, e) =>
                {
                    var box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f != form && f.Visible);
                    if (box == null) return;
                    timer.Stop();
                    shown = box.Text;
                    box.Close();
                };
                timer.Start();
                email.Button_Send.PerformClick();
                timer.Dispose();
                Assert.Equal("Email Sent", shown);
                Assert.False(form.Visible);

                var sent = new Outlook.Application().GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderSentMail)
                    .Items.Cast<Outlook.MailItem>().Single(m => m.Subject == "Monthly sales");
                Assert.Equal("finance@example.com", sent.To);
                Assert.Matches("^<html style=\"font-family:[^;]+; font-size:11pt;\"><span style=\"font-weight:bold; font-style:normal; color:\\w+;\">Hello</span><br />"
                    + "<span style=\"font-weight:normal; font-style:normal; color:\\w+;\">Totals attached</span><br /></html>$", sent.HTMLBody);
                var attached = sent.Attachments.Cast<Outlook.Attachment>().Single();
                Assert.Equal(("Sales report", zip), (attached.DisplayName, attached.PathName));
            }
            finally { File.Delete(report); File.Delete(zip); }
        }
    }
}

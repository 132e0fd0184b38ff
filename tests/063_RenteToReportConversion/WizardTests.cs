using System;
using System.Data.Odbc;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Crystal.Utility;
using RenteTo.ReportConversion;
using RenteTo.Reporting;
using Xunit;

public class WizardTests : IDisposable
{
    readonly string _dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
    readonly string _ini = Path.Combine(Path.GetDirectoryName(typeof(mainForm).Assembly.Location), "ReportConversionWizard.ini");
    readonly string _shippedIni;

    public WizardTests()
    {
        Directory.CreateDirectory(Path.Combine(_dir, "reports"));
        Environment.SetEnvironmentVariable("ODBCINI", Path.Combine(_dir, "odbc.ini"));
        File.WriteAllText(Path.Combine(_dir, "odbc.ini"), $"[SOTAMAS90]\nDriver=SQLite3\nDatabase={Path.Combine(_dir, "erp.db")}\n");
        _shippedIni = File.ReadAllText(_ini);
    }

    public void Dispose()
    {
        File.WriteAllText(_ini, _shippedIni);
        Directory.Delete(_dir, true);
    }

    void Sql(string sql)
    {
        using (var connection = new OdbcConnection("DSN=SOTAMAS90"))
        {
            connection.Open();
            var command = connection.CreateCommand();
            command.CommandText = sql;
            command.ExecuteNonQuery();
        }
    }

    // A report on the ERP's customer table, stamped with the given keywords.
    void Report(string name, string keywords)
    {
        using (var report = new Report())
        {
            report.AddTable("AR_Customer", "DSN=SOTAMAS90;QE_ServerDescription=SOTAMAS90");
            report.GetSectionByName("Da").AddFieldObject(report.GetTableDataField("AR_Customer", "CustomerName"), 0, 0, 2880, 240);
            report.KeywordsInReport = keywords;
            report.SaveAs(Path.Combine(_dir, "reports", name));
        }
    }

    static T Get<T>(mainForm form, string name) => (T)typeof(mainForm).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form);

    static void Click(mainForm form, string handler)
    {
        typeof(mainForm).GetMethod(handler, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(form, new object[] { form, EventArgs.Empty });
        // The search and the conversion run on a worker thread that reports through Invoke.
        for (int i = 0; i < 1000 && Get<System.Threading.Thread>(form, "_workerThread") != null; i++)
        {
            Application.DoEvents();
            System.Threading.Thread.Sleep(10);
        }
    }

    [Fact]
    public void WizardListsTheReportsNotYetConvertedAndConvertsThem()
    {
        Sql("CREATE TABLE SY_Company (CompanyCode TEXT)");
        Sql("CREATE TABLE AR_Customer (CustomerNo TEXT, CustomerName TEXT)");
        Sql("INSERT INTO AR_Customer VALUES ('C0', 'Abel')");
        Report("done.rpt", "Converted to version 2024.1");
        Report("sales.rpt", "Sales");
        Report("aging.rpt", "");
        Sql("CREATE TABLE AR_Customer2 (CustomerNo TEXT, Name TEXT)");
        File.WriteAllText(_ini, _shippedIni.Replace("[Tables]", "[Tables]\r\nAR_Customer=AR_Customer2\r\n[AR_Customer2]\r\nCustomerName=Name"));

        using (var form = new mainForm())
        {
            form.Show();
            Click(form, "nextButton_Click");
            Click(form, "nextButton_Click");
            Get<TextBox>(form, "reportPathTextBox").Text = Path.Combine(_dir, "reports");
            Click(form, "reportSearchButton_Click");
            ListView list = Get<ListView>(form, "reportListView");
            Assert.Equal(new[] { "aging.rpt", "sales.rpt" }, list.Items.Cast<ListViewItem>().Select(i => i.Text).OrderBy(n => n));

            Click(form, "reportSelectAllButton_Click");
            Click(form, "nextButton_Click");
            Click(form, "nextButton_Click");

            string log = Get<TextBox>(form, "convertingTextBox").Text;
            Assert.Equal(2, log.Split('\n').Count(l => l.StartsWith("Status: Complete")));
            Assert.True(File.Exists(Path.Combine(_dir, "reports", "sales.rp_")));
            Assert.All(Reports.GetFileKeywords(Path.Combine(_dir, "reports")), k => Assert.Equal("Converted to version 2024.1", k.Keywords));

            Click(form, "reportClearButton_Click");
            Click(form, "reportSearchButton_Click");
            Assert.Empty(list.Items);
        }
    }

    [Fact]
    public void AFolderGoneBeforeTheSearchIsReportedAndTheSearchCanRunAgain()
    {
        Sql("CREATE TABLE SY_Company (CompanyCode TEXT)");
        string gone = Path.Combine(_dir, "gone");
        Directory.CreateDirectory(gone);

        using (var form = new mainForm())
        {
            form.Show();
            Click(form, "nextButton_Click");
            Click(form, "nextButton_Click");
            Get<TextBox>(form, "reportPathTextBox").Text = gone;
            Directory.Delete(gone);
            string shown = null;
            var timer = new Timer { Interval = 200 };
            timer.Tick += (s, e) =>
            {
                foreach (Form open in Application.OpenForms)
                    if (open != form) { shown = open.Text; timer.Stop(); open.Close(); break; }
            };
            timer.Start();
            Click(form, "reportSearchButton_Click");
            timer.Stop();

            Assert.Equal("Error", shown);
            Assert.True(Get<Button>(form, "reportSearchButton").Enabled);
            Assert.Empty(Get<ListView>(form, "reportListView").Items);
        }
    }
}

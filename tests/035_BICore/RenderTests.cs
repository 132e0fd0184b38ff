using System;
using System.Data.Odbc;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;
using BICore;
using Evdavia.NET.Publishing;
using Evdavia.NET.Publishing.Interfaces;
using FENVELIN.Tests;
using Xunit;
using Excel = Microsoft.Office.Interop.Excel;

// Rendering a recordset into a book as the run path hands it to CXLentRender, behind the
// integration check (CoreStart), with the rows read from a small SQLite source.
public class RenderTests : IDisposable
{
    readonly string _dir = Path.Combine(Path.GetTempPath(), "render-" + Guid.NewGuid().ToString("N"));
    readonly string _source;
    readonly Repository _repo;

    public RenderTests()
    {
        Directory.CreateDirectory(_dir);
        _repo = CoreStart.Start();
        modIxsaNixAdmin.goIxsaNixFactory = new CXLentFactory();
        // Session values Main sets before the integration loads.
        modMain.GSesh.set_Item("DataOutViaQueryTable", false);
        modMain.GSesh.set_Item("ToggleCalcOffDuringRangeNaming", true);
        modMain.GSesh.set_Item("ProfileExec", 0);
        _source = Path.Combine(_dir, "sales.db");
        Exec(_source, "CREATE TABLE sales (region TEXT, amount REAL)", "INSERT INTO sales VALUES ('North', 120.5)", "INSERT INTO sales VALUES ('South', 80)");
    }

    public void Dispose()
    {
        modIxsaNixAdmin.gblnUnattendedExec = false;
        ((Excel.Application)modIxsaNixAdmin.goIxsaNixFactory.Application).Quit();
        _repo.Dispose();
        Directory.Delete(_dir, true);
    }

    static object Exec(string db, params string[] sql)
    {
        object last = null;
        using (var cn = new OdbcConnection("Driver=SQLite3;Database=" + db))
        {
            cn.Open();
            foreach (var s in sql) last = new OdbcCommand(s, cn).ExecuteScalar();
        }
        return last;
    }

    ADODB.Recordset Sales()
    {
        var rs = new ADODB.Recordset();
        rs.Open("SELECT region, amount FROM sales", "Driver=SQLite3;Database=" + _source);
        return rs;
    }

    static Excel.Workbook ActiveBook => ((Excel.Application)modIxsaNixAdmin.goIxsaNixFactory.Application).ActiveWorkbook;

    [Fact]
    public void RowsNamesParametersAndFormatsAreWrittenAndTheBookSaved()
    {
        var r = new CXLentRender { ReportName = "Sales", AutoFormatDataSheet = true, HideDataSheet = true, ProtectBook = true, ParamsOnSecondSheet = true };
        r.OutputFile = Path.Combine(_dir, "Sales.xlsx");
        var rs = Sales();
        object[,] param = { { null, null }, { null, null }, { "2024", "North" }, { "Year", "Region" } };

        Assert.True(r.RenderToXL(ref rs, -1, false, param), r.LastError);

        var book = ActiveBook;
        var data = (Excel.Worksheet)book.Worksheets[1];
        Assert.Equal(new object[] { "region", "amount", "North", 120.5, "South", 80.0 },
            new[] { data.Range["A1"].Value, data.Range["B1"].Value, data.Range["A2"].Value, data.Range["B2"].Value, data.Range["A3"].Value, data.Range["B3"].Value });
        Assert.Equal("=" + data.Name + "!$A:$A", data.Names.Item("region").RefersTo);
        Assert.Equal("=" + data.Name + "!$A$1:$B$3", data.Names.Item("RawData").RefersTo);
        Assert.Equal("=\"Sales\"", book.Names.Item("SV_REPORT_NAME").RefersTo);
        Assert.Equal(Excel.XlSheetVisibility.xlSheetHidden, data.Visible);
        Assert.True(book.ProtectStructure);
        var parameters = (Excel.Worksheet)book.Worksheets[2];
        Assert.Equal(new object[] { "Year", "2024", "Region", "North", "Sales" },
            new[] { parameters.Range["C3"].Value, parameters.Range["D3"].Value, parameters.Range["C4"].Value, parameters.Range["D4"].Value, parameters.Range["G4"].Value });

        Assert.Equal(r.OutputFile, r.SavedAs);
        var saved = book.Application.Workbooks.Open(r.OutputFile);
        Assert.Equal(80.0, ((Excel.Worksheet)saved.Worksheets[1]).Range["B3"].Value);
    }

    [Fact]
    public void TheRowsGoOntoTheTemplatesOutputSheetWithinTheRowLimit()
    {
        var app = new Excel.Application();
        var tmpl = app.Workbooks.Add();
        ((Excel.Worksheet)tmpl.Worksheets[1]).Name = "Notes";
        ((Excel.Worksheet)tmpl.Worksheets[1]).Range["A1"].Value = "Regional sales";
        var dataSheet = (Excel.Worksheet)tmpl.Worksheets.Add(After: tmpl.Worksheets[1]);
        dataSheet.Name = "Data";
        string template = Path.Combine(_dir, "Sales.xltx");
        tmpl.SaveAs(template);
        app.Quit();

        var r = new CXLentRender { OutputTemplate = template, OutPutRanges = new object[] { 2 } };
        var rs = Sales();
        Assert.True(r.RenderToXL(ref rs, 1), r.LastError);

        var book = ActiveBook;
        Assert.Equal("Regional sales", ((Excel.Worksheet)book.Worksheets["Notes"]).Range["A1"].Value);
        var data = (Excel.Worksheet)book.Worksheets["Data"];
        Assert.Equal("North", data.Range["A2"].Value);
        Assert.Null(data.Range["A3"].Value);
        Assert.Equal("=Data!$A$1:$B$2", data.Names.Item("RawData").RefersTo);
    }

    // A file type no book can be saved as ends the render with the output error, and nothing is written.
    [Fact]
    public void AnOutputFileOfAnUnknownTypeFailsTheRender()
    {
        var r = new CXLentRender { OutputFile = Path.Combine(_dir, "Sales.txt") };
        var rs = Sales();

        Assert.False(r.RenderToXL(ref rs));

        Assert.True(r.ErrorsOccurred);
        Assert.Contains("Sales.txt", r.LastError);
        Assert.False(File.Exists(r.OutputFile));
    }

    // A template is saved in the template format its extension names; a book in the book format.
    [Theory]
    [InlineData("Sales.xlt", true, 56)]
    [InlineData("Sales.xltx", true, 54)]
    [InlineData("Sales.XLTM", true, 53)]
    [InlineData("Sales.xlsx", false, 51)]
    [InlineData("Sales.xlsx", true, 0)]
    [InlineData("Sales.txt", false, 0)]
    public void TheExcelFormatFollowsTheFileExtension(string file, bool template, int format)
    {
        Assert.Equal(format, modExcelFunctions.GetExcelFileFormatFromExtension(file, template));
    }

    // An ETL unit's pre-script made by the table check stops at the first table the target lacks.
    [Fact]
    public void TheTableCheckPreScriptStopsAtAMissingTargetTable()
    {
        string target = Path.Combine(_dir, "warehouse.db");
        Exec(target, "CREATE TABLE sales_fact (region TEXT, amount REAL)");
        string script = modETL.BuildTableExistenceCheckScript("SELECT f.region FROM sales_fact f INNER JOIN regions r ON f.region = r.code");
        var cn = new BICore.CData { ConnectionString = "Driver=SQLite3;Database=" + target };
        bool showScripts = true;
        int ignoreNative = 0;

        var ex = Assert.ThrowsAny<Exception>(() => cn.ExecConditionalTransactionBatch(Microsoft.VisualBasic.Strings.Split(script + "CREATE TABLE load_log (note TEXT)", ">>"), false, "", false, "", false, ref showScripts, ref ignoreNative));

        Assert.StartsWith("The table regions does not exist and is referenced in the SQL statement", ex.Message);
        Assert.Equal(0L, Convert.ToInt64(Exec(target, "SELECT COUNT(*) FROM sqlite_master WHERE name = 'load_log'")));
    }

    // A script that stops at an error does not leave the next script on the same connection
    // counted as nested: that one still ends with its Complete.
    [Fact]
    public void AScriptAfterAFailedOneStillCompletes()
    {
        var cn = new BICore.CData { ConnectionString = "Driver=SQLite3;Database=" + Path.Combine(_dir, "warehouse.db") };
        bool showScripts = false;
        int ignoreNative = 0;
        int completed = 0;
        cn.Complete += (message, guid) => completed++;

        Assert.ThrowsAny<Exception>(() => cn.ExecConditionalTransactionBatch(new object[] { "INSERT INTO no_such_table VALUES (1)" }, false, "", false, "", false, ref showScripts, ref ignoreNative));
        completed = 0;
        cn.ExecConditionalTransactionBatch(new object[] { "CREATE TABLE load_log (note TEXT)" }, false, "", false, "", false, ref showScripts, ref ignoreNative);

        Assert.Equal(1, completed);
    }

    // An unattended run refreshes the book through the generator's refresher and publishes the
    // rendered sheets by the directives the template links them to.
    [Fact]
    public void AnUnattendedRunPublishesLinkedSheetsToAFolderAndByEmail()
    {
        string generator = Path.Combine(_dir, "SIGenerator");
        Directory.CreateDirectory(generator);
        foreach (var dll in new[] { "Evdavia.NET.Publishing.dll", "Evdavia.NET.PublishingEngine.dll", "ALXLBIRNDR.dll" })
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, dll), Path.Combine(generator, dll));
        string commonFiles = Environment.GetEnvironmentVariable("CommonProgramFiles");
        Environment.SetEnvironmentVariable("CommonProgramFiles", _dir);
        modMain.GSesh.set_Item("Conn", _dir + "\\evdavia.svd");
        string published = Path.Combine(_dir, "published");
        Directory.CreateDirectory(published);
        string settingsFile = EmailSettings.GetFilePath();
        string settingsBefore = File.Exists(settingsFile) ? File.ReadAllText(settingsFile) : null;
        try
        {
            using (var smtp = new SmtpListener())
            {
                new EmailSettings { SMTPOutgoingMailServer = "127.0.0.1", PortNumber = smtp.Port, SMTPEmailAddr = "reports@example.com", _MailServerOption = EmailSettings.MailServerOption.SMTP }.Save();
                new PublishingDirectivesManager(_dir + "\\Distribution\\");
                var d = new PublishingDirective();
                d.DirectoryDirective.isEnabled = true;
                d.DirectoryDirective.Location = published;
                d.DirectoryDirective.FileDetails.FileName = "Sales";
                d.DirectoryDirective.FileDetails.DistributeSeparateDocs = true;
                d.DirectoryDirective.FileDetails.Format = new eFileFormatInfo(eFileFormat.xlsx);
                d.EmaileDirective.isEnabled = true;
                d.EmaileDirective.To = "ann@example.com";
                d.EmaileDirective.Subject = "Sales";
                d.EmaileDirective.Body = @"{\rtf1\ansi Attached.\par}";
                d.EmaileDirective.FileDetails.FileName = "Sales";
                d.EmaileDirective.FileDetails.Format = new eFileFormatInfo(eFileFormat.xlsx);
                d.Save(_dir + "\\Distribution\\Monthly.rul");

                var app = new Excel.Application();
                var tmpl = app.Workbooks.Add();
                ((Excel.Worksheet)tmpl.Worksheets[1]).Name = "Data";
                ((Excel.Worksheet)tmpl.Worksheets.Add(After: tmpl.Worksheets[1])).Name = "Notes";
                var info = new WorkbookPublishingInfo(tmpl) { AutoDistributeFromScheduledReport = true };
                info.PublishingDirectiveLinks.Add(new WorksheetPublishingDirectiveLink { SheetName = "Data", PublishingDirectiveName = "Monthly" });
                info.PublishingDirectiveLinks.Add(new WorksheetPublishingDirectiveLink { SheetName = "Notes", PublishingDirectiveName = "Weekly" });
                info.Save();
                string template = Path.Combine(_dir, "Sales.xltx");
                tmpl.SaveAs(template);
                app.Quit();

                modIxsaNixAdmin.gblnUnattendedExec = true;
                var r = new CXLentRender { OutputTemplate = template };
                var rs = Sales();
                Assert.True(r.RenderToXL(ref rs), r.LastError);

                // Weekly has no directive file, so the Notes sheet is not published.
                Assert.Equal(new[] { "Sales_Data.xlsx" }, Array.ConvertAll(Directory.GetFiles(published), Path.GetFileName));
                var copy = ActiveBook.Application.Workbooks.Open(Path.Combine(published, "Sales_Data.xlsx"));
                Assert.Equal(120.5, ((Excel.Worksheet)copy.Worksheets[1]).Range["B2"].Value);
                string mail = smtp.Received.Wait(5000) ? smtp.Received.Result : "";
                Assert.Contains("RCPT TO:<ann@example.com>", mail);
                Assert.Contains("Sales.xlsx", mail);
            }
        }
        finally
        {
            Environment.SetEnvironmentVariable("CommonProgramFiles", commonFiles);
            if (settingsBefore == null) File.Delete(settingsFile); else File.WriteAllText(settingsFile, settingsBefore);
        }
    }
}

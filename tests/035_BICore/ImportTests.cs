using System;
using System.IO;
using System.Linq;
using BICore;
using FENVELIN.Tests;
using Xunit;

public class ImportTests
{
    // A report file exported from another repository by the export library, as the explorer's
    // export writes it.
    internal static string ExportedReport()
    {
        using (var a = new Repository())
        {
            a.Scalar("INSERT OR REPLACE INTO master (id, metabase_version) VALUES (1, '7.1.6')");
            a.Scalar("INSERT INTO connection_type (id, name) VALUES (1, 'SQLite')");
            a.Scalar("INSERT INTO connection_info (id, name, connection_type_id) VALUES (3, 'Sales DB', 1)");
            a.Scalar("INSERT INTO container (id, name, connection_info_id, source) VALUES (5, 'Customers', 3, 'customers')");
            a.Scalar("INSERT INTO expression (id, name, container_id, source) VALUES (11, 'Code', 5, 'code')");
            a.Scalar("INSERT INTO report (id, name, report_code, consolidator) VALUES (20, 'Customer list', 'CL1', 0)");
            a.Scalar("INSERT INTO report_entity (id, report_id, entity_id, report_entity_type_id, sequence_id) VALUES (29, 20, 5, 1, 0)");
            a.Scalar("INSERT INTO report_entity (id, report_id, entity_id, report_entity_type_id, sequence_id) VALUES (30, 20, 11, 2, 1)");
            string file = Path.Combine(Path.GetTempPath(), "rep-" + Guid.NewGuid().ToString("N") + ".alx");
            var cn = new ADODB.Connection();
            cn.Open(a.ConnectionString);
            var exp = new ObvoLor.PLRepOut { Connection = cn, PromptExportSucceed = false, PromptExportMetabaseVersion = false, ExporterCompanyIdentifier = "Acme Ltd", MetabaseVersionOptions = new[] { "7.1.6" } };
            exp.ExportReport(20, 5, "Customer list", "Sales DB", "SQLite", "", file, false, 1, false, "");
            cn.Close();
            return file;
        }
    }

    internal static Repository Start()
    {
        var repo = QueryToolTests.Start();
        repo.Scalar("INSERT OR REPLACE INTO master (id, metabase_version) VALUES (1, '7.1.6')");
        foreach (var kv in new (string, object)[] { ("DefaultTemplatePath", Path.GetTempPath()), ("UpdateRepositoryPath", ""), ("CompanyName", "Acme Ltd"), ("AbsolutePathing", false), ("DefaultCubeFilePath", "") })
            modMain.GSesh.set_Item(kv.Item1, kv.Item2);
        return repo;
    }

    // Import onto a connection (the connection's and the folder's Import): the report lands in
    // the named folder with its container on that connection; a report code already present is
    // skipped.
    [Fact]
    public void AReportFileImportsIntoTheFolderOnTheChosenConnection()
    {
        using (var repo = Start())
        {
            string file = ExportedReport();
            try
            {
                modImport.ImportEvdaviaReport(3, "Sales DB", "SQLite", file, "Debtors", true, "", false);
                Assert.Equal("Debtors", repo.Scalar("SELECT g.name FROM groups g JOIN group_detail d ON d.group_id = g.id JOIN report r ON r.id = d.member_id WHERE r.name = 'Customer list'"));
                Assert.Equal(3L, Convert.ToInt64(repo.Scalar("SELECT connection_info_id FROM container WHERE name = 'Customers'")));

                modImport.ImportEvdaviaReport(3, "Sales DB", "SQLite", file, "Debtors", true, "CL1", false);
                Assert.Equal(1L, Convert.ToInt64(repo.Scalar("SELECT COUNT(*) FROM report")));
            }
            finally { File.Delete(file); }
        }
    }

    // A stored (uncompressed) cabinet holding one file, the form the .al_ report files take.
    static void Cabinet(string file, string cab)
    {
        byte[] d = File.ReadAllBytes(file);
        const string name = "report.alx";
        int blocks = (d.Length + 32767) / 32768, dataAt = 44 + 16 + name.Length + 1;
        using (var w = new BinaryWriter(File.Create(cab)))
        {
            w.Write(System.Text.Encoding.ASCII.GetBytes("MSCF")); w.Write(0); w.Write(dataAt + blocks * 8 + d.Length); w.Write(0);
            w.Write(44); w.Write(0); w.Write((short)0x103); w.Write((short)1); w.Write((short)1); w.Write((short)0); w.Write(0);
            w.Write(dataAt); w.Write((short)blocks); w.Write((short)0);
            w.Write(d.Length); w.Write(0); w.Write(0L); w.Write(System.Text.Encoding.ASCII.GetBytes(name + "\0"));
            for (int o = 0; o < d.Length; o += 32768)
            {
                int n = Math.Min(32768, d.Length - o);
                w.Write(0); w.Write((short)n); w.Write((short)n); w.Write(d, o, n);
            }
        }
    }

    // Bulk import: every .al_ file under the import path whose report is not yet in its folder is
    // imported onto the auto-connect connection, into the folder named after its subfolder; a
    // second pass finds nothing new. Without an auto-connect connection it is refused.
    [Fact]
    public void BulkImportTakesNewReportFilesOnceOntoTheAutoConnectConnection()
    {
        using (var repo = Start())
        {
            string ur = Path.Combine(Path.GetTempPath(), "ur-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Path.Combine(ur, "Debtors"));
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "expand.exe"), Path.Combine(ur, "EXPAND.EXE"));
            modMain.GSesh.set_Item("UpdateRepositoryPath", ur + "\\");
            string file = ExportedReport();
            Cabinet(file, Path.Combine(ur, "Debtors", "CL1.al_"));
            try
            {
                Assert.Contains("auto", Assert.ThrowsAny<Exception>(() => new BulkImportManager(ur).BulkImportNewReports()).Message, StringComparison.OrdinalIgnoreCase);
                repo.Scalar("UPDATE connection_info SET is_pvs_auto_connect = -1 WHERE id = 3");
                // The report goes in; stamping the import date then stops at the Jet function
                // Now(), which SQLite does not have.
                Assert.Contains("Now", Assert.ThrowsAny<Exception>(() => new BulkImportManager(ur).BulkImportNewReports()).Message);
                Assert.Equal("Debtors", repo.Scalar("SELECT g.name FROM groups g JOIN group_detail d ON d.group_id = g.id JOIN report r ON r.id = d.member_id WHERE r.name = 'Customer list'"));
                Assert.Equal(BulkImportManager.eBulkImportAction.eNoNewImportReportsExist, new BulkImportManager(ur).BulkImportNewReports());
            }
            finally
            {
                // The progress window stays up for the user to close.
                foreach (var f in System.Windows.Forms.Application.OpenForms.OfType<BulkImportOverview>().ToList()) f.Close();
                File.Delete(file);
                Directory.Delete(ur, true);
            }
        }
    }

    // Cancel pressed from the keyboard (a click with no mouse-down) stops the bulk import at the
    // next report.
    [Fact]
    public void BulkImportCancelFromTheKeyboardStopsAtTheNextReport()
    {
        var frm = new BulkImportOverview(3);
        frm.Show();
        try
        {
            Assert.True(frm.UpdateProgress(0, "First"));
            frm.btnCancel.PerformClick();
            Assert.False(frm.UpdateProgress(1, "Second"));
        }
        finally { frm.Close(); }
    }

    // A PIP file keeps the repository connection and the report to run, scrambled; the PIP start
    // mode reads them back.
    [Fact]
    public void APipFileCarriesTheConnectionAndReportScrambled()
    {
        using (var repo = Start())
        {
            string file = Path.Combine(Path.GetTempPath(), "run-" + Guid.NewGuid().ToString("N") + ".pr1");
            try
            {
                new CPipFile { ConnectionString = repo.ConnectionString, ReportID = 42, PipeFile = file }.Persist();
                Assert.DoesNotContain("SQLite3", File.ReadAllText(file));

                var read = new CPipFile { PipeFile = "\"" + file + "\"" };
                read.DePersist();
                Assert.Equal(42, read.ReportID);
                Assert.Equal(repo.ConnectionString, read.ConnectionString);
            }
            finally { File.Delete(file); }
            Assert.ThrowsAny<Exception>(() => new CPipFile { PipeFile = file }.DePersist());
        }
    }
}

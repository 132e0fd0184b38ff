using System;
using System.Data.Odbc;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using BICore;
using Xunit;

// Paths the assemblies' versions open: the core's program version (the OLAP module, version 6 on),
// the join tool's DLL version against the level the core asks for, and the export library's
// version against the one it stamps on its files.
public class VersionPathTests
{
    // Clicks the named button of each visible window of the type named, on every idle turn.
    static EventHandler Answer(string form, string button) => (s, e) =>
    {
        foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.GetType().Name == form).ToList())
            ((Button)f.Controls.Find(button, true)[0]).PerformClick();
    };

    // A data-pump report run to its target: the rows of "Sales" go into a table of another SQLite
    // database, reached through a connection of the repository, instead of into a book.
    [Fact]
    public void DataPumpReportLoadsItsTargetConnection()
    {
        using (var repo = ReportRunTests.Start())
        {
            string target = Path.Combine(Path.GetTempPath(), "pump-" + Guid.NewGuid().ToString("N") + ".db");
            repo.Scalar("INSERT INTO connection_info (id, name, connection_type_id, catalog, server, uid, pwd) VALUES (10, 'Warehouse', 1, '" + target + "', '', '', '')");
            repo.Scalar("UPDATE report SET consolidator = 7, pump_targ_conn_name = '10', pump_targ_sql = 'SELECT region, amount FROM sales_copy', pump_target_action = 2, " +
                "pump_targ_ddl_create = 'CREATE TABLE sales_copy (region VARCHAR(20), amount INTEGER)' WHERE id = 7");
            ADODB.Recordset rs = null; bool noData = false;
            Assert.True(modRunReport.RunReportByID(7, ref modIxsaNixAdmin.goShellInfo, -1, false, "", false, ref rs, false, false, false, "", CXLentRender.eSupportedOutputFormats.eXLS, false, false, "", null, ref noData));
            using (var cn = new OdbcConnection("Driver=SQLite3;Database=" + target))
            {
                cn.Open();
                Assert.Equal(35L, Convert.ToInt64(new OdbcCommand("SELECT SUM(amount) FROM sales_copy", cn).ExecuteScalar()));
            }
            File.Delete(target);
        }
    }

    // Before it opens the join tool of a container, the core asks the tool's DLL for the interface
    // level it needs (6.0.5).
    [Fact]
    public void JoinToolMeetsTheInterfaceLevelTheCoreAsks()
    {
        using (CoreStart.Start())
        {
            object tool = new GALVALIO.CJoinTool();
            modIBrowsableExtensions.AssertIsCompatableDLLVersion(ref tool, "GALVALIO.DLL");
        }
    }

    // An attended import of a file the export library has just written shows the import window
    // (answered with OK) but no question about a file from a newer library.
    [Fact]
    public void AttendedImportOfAFreshExportAsksNoVersionQuestion()
    {
        using (var repo = ImportTests.Start())
        {
            string file = ImportTests.ExportedReport();
            bool asked = false;
            EventHandler ok = Answer("frmImportRep", "cmdOK");
            EventHandler question = (s, e) =>
            {
                // The newer-version question, or the closing "Import Succeeded." note.
                foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.GetType().Name == "MessageBoxForm").ToList()) { asked |= f.Text == "File Version Compatability"; f.Close(); }
            };
            Application.Idle += ok; Application.Idle += question;
            try
            {
                modImport.ImportEvdaviaReport(3, "Sales DB", "SQLite", file, "Debtors", false, "", false);
                Assert.False(asked);
                Assert.Equal("Debtors", repo.Scalar("SELECT g.name FROM groups g JOIN group_detail d ON d.group_id = g.id JOIN report r ON r.id = d.member_id WHERE r.name = 'Customer list'"));
            }
            finally { Application.Idle -= ok; Application.Idle -= question; File.Delete(file); }
        }
    }
}

using System;
using System.IO;
using Xunit;

namespace ObvoLor.Tests
{
    public class ExportImportTests
    {
        static ADODB.Connection Open(Repository repo)
        {
            var cn = new ADODB.Connection();
            cn.Open(repo.ConnectionString);
            return cn;
        }

        static void Seed(Repository a)
        {
            a.Scalar("INSERT OR REPLACE INTO master (id, metabase_version) VALUES (1, '7.1.6')");
            a.Scalar("INSERT INTO company (id, name) VALUES (1, 'Acme Ltd')");
            a.Scalar("INSERT INTO connection_type (id, name) VALUES (1, 'SQL Server')");
            a.Scalar("INSERT INTO connection_info (id, name, connection_type_id) VALUES (3, 'Sales DB', 1)");
            a.Scalar("INSERT INTO container (id, name, connection_info_id, source) VALUES (5, 'Customers', 3, 'customers')");
            a.Scalar("INSERT INTO expression (id, name, container_id, source) VALUES (11, 'Code', 5, 'code')");
            a.Scalar("INSERT INTO expression (id, name, container_id, source) VALUES (12, 'Balance', 5, 'balance')");
            a.Scalar("INSERT INTO groups (id, name, type) VALUES (2, 'Debtors', 'R')");
            a.Scalar("INSERT INTO report (id, name, report_code, consolidator) VALUES (20, 'Customer list', 'CL1', 0)");
            a.Scalar("INSERT INTO report_entity (id, report_id, entity_id, report_entity_type_id, sequence_id) VALUES (29, 20, 5, 1, 0)");
            a.Scalar("INSERT INTO report_entity (id, report_id, entity_id, report_entity_type_id, sequence_id) VALUES (30, 20, 11, 2, 1)");
            a.Scalar("INSERT INTO report_entity (id, report_id, entity_id, report_entity_type_id, sequence_id) VALUES (31, 20, 12, 2, 2)");
        }

        static string Export(Repository a)
        {
            string file = Path.Combine(Path.GetTempPath(), "rep-" + Guid.NewGuid().ToString("N") + ".alx");
            var exp = new PLRepOut();
            exp.Connection = Open(a);
            exp.PromptExportSucceed = false;
            exp.PromptExportMetabaseVersion = false;
            exp.RequestedExportWithReportProtection = false;
            exp.ExporterCompanyIdentifier = "Acme Ltd";
            exp.MetabaseVersionOptions = new[] { "7.1.6" };
            exp.ExportReport(20, 5, "Customer list", "Sales DB", "SQL Server", "", file, false, 1, false, "");
            return file;
        }

        static void Target(Repository b)
        {
            b.Scalar("INSERT OR REPLACE INTO master (id, metabase_version) VALUES (1, '7.1.6')");
            b.Scalar("INSERT INTO company (id, name) VALUES (1, 'Acme Ltd')");
            b.Scalar("INSERT INTO connection_type (id, name) VALUES (1, 'SQL Server')");
            b.Scalar("INSERT INTO connection_info (id, name, connection_type_id) VALUES (7, 'Warehouse', 1)");
        }

        [Fact]
        public void AProtectedContainerIsRefusedWithoutItsPin()
        {
            using (var a = new Repository())
            using (var b = new Repository())
            {
                Seed(a);
                a.Scalar("UPDATE container SET prot_usage = 'Beta Co', prot_creator = 'Vendor Ltd', prot_stamp = '00' WHERE id = 5");
                string file = Export(a);
                Target(b);
                var imp = new PLRepOut();
                imp.Connection = Open(b);
                bool asked = false;
                string told = "";
                EventHandler answer = (s, e) =>
                {
                    foreach (System.Windows.Forms.Form f in System.Windows.Forms.Application.OpenForms)
                    {
                        if (f is frmImportHandShake hs && hs.Visible)
                        {
                            asked = hs.txtLicensedUser.Text == "Beta Co" && hs.txtVendor.Text == "Vendor Ltd";
                            hs.cmdOk.PerformClick();
                            return;
                        }
                        if (f.GetType().Name.Contains("MessageBox") && f.Visible)
                        {
                            // The import's failure message: read its text and dismiss it.
                            foreach (var fi in f.GetType().GetFields(System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic))
                                if (fi.FieldType == typeof(string)) told += fi.GetValue(f) + "|";
                            f.Close();
                            return;
                        }
                    }
                };
                System.Windows.Forms.Application.Idle += answer;
                try
                {
                    imp.ImportReport(7, Path.GetTempPath(), "Warehouse", "SQL Server", file, "Debtors", true, "", 0, "Acme Ltd", false);
                }
                finally { System.Windows.Forms.Application.Idle -= answer; File.Delete(file); }
                Assert.True(asked);
                Assert.Contains("PIN entered is not valid", told);
                Assert.Equal(0L, Convert.ToInt64(b.Scalar("SELECT COUNT(*) FROM report")));
                Assert.Equal(0L, Convert.ToInt64(b.Scalar("SELECT COUNT(*) FROM container")));
            }
        }

        [Fact]
        public void ACancelledVersionChoiceCancelsTheExportAndTheNextExportAsksAgain()
        {
            using (var a = new Repository())
            {
                Seed(a);
                string file = Path.Combine(Path.GetTempPath(), "rep-" + Guid.NewGuid().ToString("N") + ".alx");
                var exp = new PLRepOut();
                exp.Connection = Open(a);
                exp.PromptExportSucceed = false;
                exp.RequestedExportWithReportProtection = false;
                exp.ExporterCompanyIdentifier = "Acme Ltd";
                exp.MetabaseVersionOptions = new[] { "7.1.6", "7.0.0" };
                int asked = 0;
                EventHandler answer = (s, e) =>
                {
                    foreach (System.Windows.Forms.Form f in System.Windows.Forms.Application.OpenForms)
                        if (f.Visible && f.Text.StartsWith("Choose"))
                        {
                            f.DialogResult = ++asked == 1 ? System.Windows.Forms.DialogResult.Cancel : System.Windows.Forms.DialogResult.OK;
                            return;
                        }
                };
                System.Windows.Forms.Application.Idle += answer;
                try
                {
                    var cancelled = Assert.ThrowsAny<Exception>(() => exp.ExportReport(20, 5, "Customer list", "Sales DB", "SQL Server", "", file, false, 1, false, ""));
                    Assert.Contains("cancelled", cancelled.Message);
                    exp.ExportReport(20, 5, "Customer list", "Sales DB", "SQL Server", "", file, false, 1, false, "");
                    Assert.Equal(2, asked);
                    Assert.True(File.Exists(file));
                }
                finally { System.Windows.Forms.Application.Idle -= answer; File.Delete(file); }
            }
        }

        [Fact]
        public void AReportExportedToAFileImportsIntoAnotherMetabaseWithItsContainerAndExpressionsRemapped()
        {
            using (var a = new Repository())
            using (var b = new Repository())
            {
                Seed(a);
                string file = Export(a);
                Assert.True(File.Exists(file));
                Target(b);
                b.Scalar("INSERT INTO container (id, name, connection_info_id, source) VALUES (1, 'Other', 7, 'other')");
                b.Scalar("INSERT INTO expression (id, name, container_id, source) VALUES (1, 'Other code', 1, 'x')");
                var imp = new PLRepOut();
                imp.Connection = Open(b);
                imp.ImportReport(7, Path.GetTempPath(), "Warehouse", "SQL Server", file, "Debtors", true, "", 0, "Acme Ltd", false);
                File.Delete(file);

                long rep = Convert.ToInt64(b.Scalar("SELECT id FROM report WHERE name = 'Customer list'"));
                long con = Convert.ToInt64(b.Scalar("SELECT id FROM container WHERE name = 'Customers'"));
                Assert.NotEqual(1L, con);
                Assert.Equal(7L, Convert.ToInt64(b.Scalar("SELECT connection_info_id FROM container WHERE id = " + con)));
                Assert.Equal(2L, Convert.ToInt64(b.Scalar("SELECT COUNT(*) FROM expression WHERE container_id = " + con)));
                Assert.Equal("code,balance", b.Scalar("SELECT group_concat(x.source) FROM (SELECT x.source FROM report_entity e JOIN expression x ON x.id = e.entity_id WHERE e.report_id = " + rep + " AND e.report_entity_type_id = 2 ORDER BY e.sequence_id) x"));
                Assert.Equal(con, Convert.ToInt64(b.Scalar("SELECT entity_id FROM report_entity WHERE report_entity_type_id = 1 AND report_id = " + rep)));
                Assert.Equal("Debtors", b.Scalar("SELECT g.name FROM groups g JOIN group_detail d ON d.group_id = g.id WHERE d.member_id = " + rep));
            }
        }
    }
}

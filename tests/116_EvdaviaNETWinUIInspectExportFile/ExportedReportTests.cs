using System;
using System.IO;
using System.Windows.Forms;
using Xunit;

namespace Evdavia.NET.WinUI.InspectExportFile.Tests
{
    public class ExportedReportTests
    {
        // The folder of the program's tools, beside its libraries as in the build.
        static readonly string Tools = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "UR");

        // A report exported compressed (through the cabinet maker) opens in the inspector, which
        // reads it back through the cabinet expander and shows its name.
        [Fact]
        public void AReportExportedCompressedOpensInTheInspector()
        {
            using (var repo = new ObvoLor.Tests.Repository())
            {
                repo.Scalar("INSERT OR REPLACE INTO master (id, metabase_version) VALUES (1, '7.1.6')");
                repo.Scalar("INSERT INTO report (id, name, report_code, consolidator) VALUES (20, 'Customer list', 'CL1', 0)");
                string file = Path.Combine(Path.GetTempPath(), "rep-" + Guid.NewGuid().ToString("N") + ".al_");
                var cn = new ADODB.Connection();
                cn.Open(repo.ConnectionString);
                var exp = new ObvoLor.PLRepOut { Connection = cn, PromptExportSucceed = false, PromptExportMetabaseVersion = false, MetabaseVersionOptions = new[] { "7.1.6" } };
                exp.ExportReport(20, -1, "Customer list", "N/A", "N/A", Path.Combine(Tools, "MAKECAB.EXE"), file);

                string shown = "";
                EventHandler read = (s, e) =>
                {
                    foreach (Form f in System.Windows.Forms.Application.OpenForms)
                        if (f.Visible && f.GetType().Name.Contains("MessageBox"))
                        {
                            shown = f.Text + ": " + f.GetType().GetField("msgbox_text", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).GetValue(f);
                            f.Close();
                            return;
                        }
                };
                System.Windows.Forms.Application.Idle += read;
                try { typeof(Program).GetMethod("Main", System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.NonPublic).Invoke(null, new object[] { new[] { file } }); }
                finally { System.Windows.Forms.Application.Idle -= read; File.Delete(file); }
                Assert.StartsWith("Report Information: Report Name: Customer list", shown);
            }
        }
    }
}

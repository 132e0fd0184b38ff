using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Extensibility;
using Microsoft.Office.Core;
using Excel = Microsoft.Office.Interop.Excel;
using Xunit;

namespace PLDRILL.Tests
{
    // The host's part: Excel creates the add-in, connects it and the user clicks its menu.
    public class ConnectTests
    {
        private static CommandBarPopup Connect(Excel.Application app)
        {
            Array custom = null;
            ((IDTExtensibility2)new Connect()).OnConnection(app, ext_ConnectMode.ext_cm_AfterStartup, null, ref custom);
            return app.CommandBars[1].Controls.Cast<CommandBarControl>().OfType<CommandBarPopup>().Single(c => c.Caption == "Report Tools");
        }

        // Clicks the named button of the first dialog of type T that opens.
        private static void ClickWhenShown(string formName, string button)
        {
            var timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                var frm = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Name == formName || f.GetType().Name == formName);
                if (frm == null || !frm.Visible) return;
                timer.Stop();
                ((Button)frm.Controls.Find(button, true)[0]).PerformClick();
            };
            timer.Start();
        }

        [Fact(Skip = "frmDriller needs its designer resources (imgDrill ImageList) before it opens")]
        public void DrillMenuRunsTheDrillReportWithTheSelectedRowsValues()
        {
            var app = new Excel.Application();
            var book = app.Workbooks.Add();
            var sheet = (Excel.Worksheet)book.ActiveSheet;
            sheet.Range["A2"].Value = "ACC100";
            sheet.Range["B2"].Value = 2024;
            sheet.Range["A3"].Value = "ACC200";
            sheet.Range["B3"].Value = 2025;
            sheet.Range["A3"].Select();

            string outFile = Path.GetTempFileName();
            string script = Path.GetTempFileName();
            File.WriteAllText(script, "#!/bin/sh\necho \"$@\" > " + outFile + "\n");
            System.Diagnostics.Process.Start("chmod", "+x " + script).WaitForExit();
            book.Names.Add("ENG_BI_EXE_NAME", "BICORE.EXE");
            book.Names.Add("ENG_BI_EXE_FULL_PATH", script);
            book.Names.Add("EVDAVIA_DRILL_SET", "ALC_DRILL_1");
            book.Names.Add("ALC_DRILL_1", "Ledger||42||1;2||ActiveSheet||1");

            var menu = Connect(app);
            Assert.Equal(6, menu.Controls.Count);
            ClickWhenShown("frmDriller", "cmdOk");
            ((CommandBarButton)menu.Controls[1]).Execute();

            for (int i = 0; i < 50 && new FileInfo(outFile).Length == 0; i++) System.Threading.Thread.Sleep(40);
            string args = File.ReadAllText(outFile);
            Assert.Contains("-R42", args);
            Assert.Contains("[_]ACC200[_]Param0", args);
            Assert.Contains("[_]2025[_]Param1", args);
        }
    }
}

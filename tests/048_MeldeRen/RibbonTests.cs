using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Office.Tools.Excel;
using Microsoft.Office.Tools.Ribbon;
using Microsoft.VisualStudio.Tools.Applications.Runtime;
using Xunit;

// The add-in and its ribbon are one per process, and its dialogs are modal: one test at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace MeldeRen.Tests
{
    /// <summary>
    /// Does Excel's part once start-up has stopped at the pipe server: raises the ribbon's Load, opens
    /// a report workbook and clicks the ribbon's buttons. Each dialog that opens is noted ("title|text")
    /// and answered by Answer, or closed.
    /// </summary>
    /// <summary>The one add-in of the process (its Globals are set once), started as Excel starts it.</summary>
    public static class Host
    {
        public static readonly ThisAddIn AddIn;
        public static readonly SIRibbon Ribbon;
        public static readonly Exception StartupError;
        public static readonly List<string> Dialogs = new List<string>();
        public static Func<Form, bool> Answer = f => false;

        static Host()
        {
            CultureInfo.DefaultThreadCurrentUICulture = Thread.CurrentThread.CurrentUICulture = new CultureInfo("en-US"); // Excel's UI language
            AddIn = new ThisAddIn(new ApplicationFactoryClass(), null);
            Ribbon = new SIRibbon();
            IEntryPoint ep = AddIn;
            ep.Initialize(null);
            ep.InitializeDataBindings();
            try { ep.FinishInitialization(); } catch (Exception ex) { StartupError = ex; }
            var seen = new HashSet<Form>();
            Application.Idle += (s, e) =>
            {
                foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.Modal).ToArray())
                {
                    if (!seen.Add(f)) continue; // each dialog is answered once, also while a nested one is open
                    var text = f.GetType().GetField("msgbox_text", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)?.GetValue(f);
                    Dialogs.Add(f.Text + "|" + text);
                    if (!Answer(f)) f.Close();
                }
            };
            // Start-up stopped at the pipe server, so Office would not load the ribbon: the example does.
            Ribbon.RaiseLoad();
        }
    }

    public class RibbonTests : IDisposable
    {
        readonly List<string> dialogs = Host.Dialogs;
        readonly ThisAddIn addIn = Host.AddIn;
        readonly SIRibbon ribbon = Host.Ribbon;
        readonly string file = Path.Combine(Path.GetTempPath(), "report-" + Guid.NewGuid().ToString("N") + ".xlsx");
        Func<Form, bool> Answer { set => Host.Answer = value; }

        public RibbonTests() { dialogs.Clear(); Answer = f => false; }

        public void Dispose() { File.Delete(file); }

        // A report workbook made in another Excel: the engine's path and the repository name.
        void OpenReport()
        {
            var wb = new Microsoft.Office.Interop.Excel.ApplicationClass().Workbooks.Add();
            wb.Names.Add("ENG_BI_EXE_FULL_PATH", "=\"" + Path.Combine(Path.GetTempPath(), "BICore.exe") + "\"");
            wb.Names.Add("ENG_BI_REPOS_PATH", "=\"" + Path.GetTempPath() + "\"");
            wb.SaveAs(file);
            addIn.Application.Workbooks.Open(file);
        }

        [Fact]
        public void Ribbon_loads_without_the_erp_groups()
        {
            Assert.NotNull(addIn.ExcelBridges);
            Assert.False(ribbon.grpDevModeSI.Visible);
            Assert.False(ribbon.btnConnect.Enabled);
        }

        [Fact]
        public void Config_file_beside_the_add_in_shows_the_developer_group_in_developer_mode()
        {
            // BIRES is looked for in the add-in's base folder up to its last separator: Excel's base
            // ends with one, this host's does not, so here that is the folder above.
            var config = Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetDirectoryName(AppDomain.CurrentDomain.BaseDirectory), "BIRES")).FullName, "Config.dat");
            try
            {
                File.WriteAllText(config, "IsX3=1\nIsDevMode=1");
                ribbon.RaiseLoad();
                Assert.True(ribbon.grpDevModeSI.Visible);
                Assert.Equal(new[] { "Connect", "Get Document", "Get Data", "Save Document" }, ribbon.grpDevModeSI.Items.Cast<RibbonButton>().Where(b => b.Visible).Select(b => b.Label));
                Assert.True(ribbon.btnConnectTest.Enabled);

                File.WriteAllText(config, "IsX3=1");
                ribbon.RaiseLoad();
                Assert.False(ribbon.grpDevModeSI.Visible);
            }
            finally { Directory.Delete(Path.GetDirectoryName(config), true); ribbon.RaiseLoad(); } // back to Excel mode for the other tests
        }

        [Fact]
        public void Opening_a_report_workbook_shows_the_report_tools_but_not_distribution()
        {
            OpenReport();
            Assert.True(ribbon.grpReportToolsSI.Visible);
            Assert.True(addIn.btnContextMenuDrillDown.Visible);
            Assert.False(ribbon.grpDistributionSI.Visible); // publishing comes with the engine's theme, absent here
        }

        [Fact]
        public void Change_month_writes_the_chosen_period_into_the_workbook()
        {
            OpenReport();
            Answer = f => f is fmChangeMonth m && Do(() => { m.cbMonths.Text = "March"; m.btnApply.PerformClick(); });
            ribbon.btnChangeMonth.PerformClick();
            Assert.Equal("=3", addIn.Application.ActiveWorkbook.Names.Item("XLGENIE_GLOBAL_CURRENT_PERIOD").RefersToR1C1);
            // Closing the form waits for a full collection, which Mono does not implement.
            Assert.Contains("Change Month Close|The method or operation is not implemented.", dialogs);
        }

        [Fact]
        public void Clean_stops_at_waiting_for_a_full_collection()
        {
            ribbon.btnClean.PerformClick();
            Assert.Equal(new[] { "Error Occurred|The method or operation is not implemented." }, dialogs);
        }

        [Fact]
        public void Save_to_x3_that_fails_is_reported()
        {
            ribbon.btnSaveToX3.PerformClick();
            Assert.StartsWith("Error Occurred|", Assert.Single(dialogs));
        }

        [Fact]
        public void Send_now_without_distribution_instructions_is_cancelled()
        {
            OpenReport();
            ribbon.btnSendNow.PerformClick();
            Assert.Equal(new[] { "Send Now|Distribution was cancelled as no Distribution Instructions have been selected for this workbook." }, dialogs);
        }

        [Fact]
        public void Drill_down_on_a_workbook_without_a_drill_set_asks_to_define_one()
        {
            OpenReport();
            ribbon.btnDrillDown.PerformClick();
            Assert.StartsWith("Create Drill Definition Name|The Drill Set Definition Name is not defined in the Workbook.", Assert.Single(dialogs));
        }

        [Fact]
        public void Metadata_path_of_a_wizard_workbook_that_was_closed_is_empty()
        {
            OpenReport();
            var old = addIn.WorkbookName;
            try
            {
                addIn.WorkbookName = Path.GetFileName(file);
                Assert.NotEqual("", modReportingTrees.GetMetaDataPath(false));
                addIn.WorkbookName = "closed-" + Guid.NewGuid().ToString("N") + ".xlsx";
                Assert.Equal("", modReportingTrees.GetMetaDataPath(false));
                Assert.Equal("", modReportingTrees.GetReportingTreesPath2());
            }
            finally { addIn.WorkbookName = old; }
        }

        [Fact]
        public void Reporting_trees_and_publishing_stop_at_their_wpf_forms()
        {
            foreach (var button in new[] { ribbon.btnReportingTrees, ribbon.btnPublishing })
            {
                var ex = Assert.Throws<TypeLoadException>(() => button.PerformClick());
                Assert.Contains("WindowsFormsIntegration", ex.Message);
            }
        }

        static bool Do(Action a) { a(); return false; } // then closed, should the answer have left it open
    }
}

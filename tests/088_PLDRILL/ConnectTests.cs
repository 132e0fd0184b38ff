using System;
using System.Linq;
using Extensibility;
using Microsoft.Office.Core;
using Excel = Microsoft.Office.Interop.Excel;
using Xunit;

namespace PLDRILL.Tests
{
    // The host's part: Excel creates the add-in and connects it.
    public class ConnectTests
    {
        // The drill and zeroing dialogs ask Win32 (kernel32/user32) for Excel's process and window
        // when they load, so clicking their buttons stops there off Windows.
        [Fact]
        public void OnConnectionBuildsTheReportToolsMenu()
        {
            var app = new Excel.Application();
            app.Workbooks.Add();
            Array custom = null;
            ((IDTExtensibility2)new Connect()).OnConnection(app, ext_ConnectMode.ext_cm_AfterStartup, null, ref custom);

            var menu = app.CommandBars[1].Controls.Cast<CommandBarControl>().OfType<CommandBarPopup>().Single(c => c.Caption == "Report Tools");
            Assert.Equal(new[] { "Drill-Down", "Hide Zero Rows", "Quick Pivot", "Format Pivot", "Add Accounts", "About Report Tools" },
                menu.Controls.Cast<CommandBarControl>().Select(c => c.Caption.Replace("&", "")));
        }
    }
}

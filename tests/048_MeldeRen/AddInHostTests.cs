using System;
using System.Linq;
using Microsoft.Office.Tools.Excel;
using Microsoft.VisualStudio.Tools.Applications.Runtime;
using Xunit;

namespace MeldeRen.Tests
{
    /// <summary>
    /// Does Excel's part for the add-in: creates ThisAddIn and its ribbon with the host's factory
    /// and starts it.
    /// </summary>
    public class AddInHostTests
    {
        [Fact]
        public void Startup_keeps_dispatcher_adds_drill_down_then_reaches_message_mode_pipe_server()
        {
            var addIn = Host.AddIn;

            // Mono has no message-mode named pipes: the RDA pipe server is where start-up stops.
            Assert.IsType<PlatformNotSupportedException>(Host.StartupError);

            Assert.NotNull(addIn.Dispatcher);
            var drill = addIn.Application.CommandBars["Cell"].Controls.Cast<Microsoft.Office.Core.CommandBarControl>().Single();
            Assert.Equal("Drill Down", drill.Caption);
        }
    }

    public class RulesTests
    {
        [Theory]
        [InlineData("Actual", "Actual Jan", "ACT01", true, "1")]
        [InlineData("Actual", "Actual 12", "ACT12", true, "12")]
        [InlineData("Actual", "Budget Jan", "BUD01", false, "")]
        [InlineData("Actual", "Actual Jan", "ACT13", false, "")]
        public void Group_items_are_the_twelve_periods_of_their_group(string group, string content, string contentTwo, bool isItem, string period)
        {
            string item = "";
            Assert.Equal(isItem, modCommon.IsGroupItem(group, content, contentTwo, ref item));
            Assert.Equal(period, item);
        }

        [Theory]
        [InlineData(1, 3, true)]
        [InlineData(2, 4, true)]
        [InlineData(1, 4, false)]
        [InlineData(4, 12, true)]
        public void Quarters_hold_three_periods(int quarter, int period, bool inQuarter)
        {
            Assert.Equal(inQuarter, modCommon.IsQuarter(quarter, period));
        }

        [Fact]
        public void Point_is_the_decimal_symbol_whatever_the_locale()
        {
            var old = System.Threading.Thread.CurrentThread.CurrentCulture;
            try
            {
                System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("de-DE");
                Assert.Equal(12.5, modCommon.GetDoubleFromStringWithPointAsDecimalSymbol("12.5"));
                Assert.Equal(0, modCommon.GetDoubleFromStringWithPointAsDecimalSymbol(null));
            }
            finally { System.Threading.Thread.CurrentThread.CurrentCulture = old; }
        }

        [Fact]
        public void Report_designer_pipe_reads_the_report_add_ins_frames()
        {
            // RDIPCClient writes RDAToRDRequest values; the designer's server decodes them as Request values.
            Assert.Equal((int)ValmeVex.ExcelFunctions.RDAtoRDBridge.RDAToRDRequest.RequestTypes.OpenManageLayouts,
                         (int)ValmeVex.ExcelFunctions.RDAtoRDBridge.Request.RequestTypes.LaunchWizard);
            Assert.Equal((int)ValmeVex.ExcelFunctions.RDAtoRDBridge.RDAToRDRequest.RequestTypes.GenerateThisLayout,
                         (int)ValmeVex.ExcelFunctions.RDAtoRDBridge.Request.RequestTypes.GenerateReportLayout);
            Assert.Equal(ValmeVex.ExcelFunctions.RDAtoRDBridge.Response.ResponseTypes.FAIL,
                         ValmeVex.ExcelFunctions.RDAtoRDBridge.Response.ResponseTypes.Error);
        }
    }
}

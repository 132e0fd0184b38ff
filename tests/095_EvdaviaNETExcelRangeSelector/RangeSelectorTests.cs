using System.Collections.Generic;
using System.Linq;
using Evdavia.NET.ExcelRangeSelector;
using Microsoft.Office.Interop.Excel;
using Xunit;

namespace Evdavia.NET.ExcelRangeSelector.Tests
{
    public class RangeSelectorTests
    {
        private readonly Application _app = new Application();
        private readonly Workbook _book;
        private readonly RangeSelector _selector = new RangeSelector();
        private readonly List<string> _events = new List<string>();

        public RangeSelectorTests()
        {
            _book = _app.Workbooks.Add();
            ((Worksheet)_book.Worksheets[1]).Name = "Sales Data";
            _selector.SelectionMade += (sheet, address, friendly) => _events.Add(sheet + "|" + address + "|" + friendly);
            _selector.UserCancelled += () => _events.Add("cancelled");
        }

        private static frmRangeSelector OpenSelector() =>
            System.Windows.Forms.Application.OpenForms.OfType<frmRangeSelector>().Last();

        [Fact]
        public void ARangePickedInExcelIsReportedWhenTheSelectionIsComplete()
        {
            var book = _book;
            _selector.UserSelectRange(ref book);
            var form = OpenSelector();

            ((Worksheet)_book.Worksheets[1]).Range["B2:C4"].Select();
            Assert.Equal("$B$2:$C$4", form.txtRange.Text);
            form.btnSelectionComplete.PerformClick();
            form.Close();

            Assert.Equal(new[] { "Sales Data|$B$2:$C$4|$B$2:$C$4" }, _events);
            _selector.ReleaseForm();
        }

        [Fact]
        public void ClosingWithoutASelectionCancelsAndAnInactiveSelectorIgnoresExcel()
        {
            var book = _book;
            _selector.UserSelectRange(ref book);
            var form = OpenSelector();
            form.cmdActive.PerformClick();

            ((Worksheet)_book.Worksheets[1]).Range["A1"].Select();
            Assert.Equal("", form.txtRange.Text);
            form.Close();

            Assert.Equal(new[] { "cancelled" }, _events);
            _selector.ReleaseForm();
        }
    }
}

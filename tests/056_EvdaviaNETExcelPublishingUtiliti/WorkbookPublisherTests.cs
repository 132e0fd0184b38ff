using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using Evdavia.NET.ExcelPublishingUtilities;
using Microsoft.Office.Interop.Excel;
using Xunit;

namespace Evdavia.NET.ExcelPublishingUtilities.Tests
{
    public class WorkbookPublisherTests : IDisposable
    {
        private readonly Application _app = new Application();
        private readonly Workbook _book;
        private readonly string _dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());

        public WorkbookPublisherTests()
        {
            Directory.CreateDirectory(_dir);
            _book = _app.Workbooks.Add();
            var income = (Worksheet)_book.Worksheets[1];
            income.Name = "Income";
            income.Range["A1:B2"].Value = new object[,] { { "Sales", 1200.0 }, { "Costs", 700.0 } };
            income.Range["B3"].Formula = "=B1-B2";
            var balance = (Worksheet)_book.Worksheets.Add(After: income);
            balance.Name = "Balance";
            balance.Range["A1"].Value = "Assets";
            _book.CustomXMLParts.Add("<report id=\"r1\" name=\"Monthly\"/>");
            _app.Calculation = XlCalculation.xlCalculationAutomatic;
            WorkbookPublisher.ChangeFormulaeToValues = true;
        }

        public void Dispose()
        {
            _app.Quit();
            Directory.Delete(_dir, true);
        }

        private Workbook Reopen(byte[] bytes)
        {
            string file = Path.Combine(_dir, Guid.NewGuid() + ".xlsx");
            File.WriteAllBytes(file, bytes);
            return _app.Workbooks.Open(file);
        }

        private List<object> Sheets(params string[] names)
        {
            var list = new List<object>();
            foreach (var n in names) list.Add(_book.Worksheets[n]);
            return list;
        }

        [Fact]
        public void XlsxOfTheWholeWorkbookKeepsValuesAndCustomXml()
        {
            var copy = Reopen(WorkbookPublisher.GetXLSXStream(Sheets("Income", "Balance")));

            Assert.Equal(2, copy.Worksheets.Count);
            var income = (Worksheet)copy.Worksheets["Income"];
            Assert.Equal("Sales", income.Range["A1"].Value);
            Assert.Equal(700.0, income.Range["B2"].Value);
            Assert.Equal(false, income.Range["B3"].HasFormula);
            Assert.Equal(1, copy.CustomXMLParts.Count);
            Assert.Contains("Monthly", copy.CustomXMLParts[1].XML);
            // The source workbook is left as it was.
            Assert.Equal("=B1-B2", ((Worksheet)_book.Worksheets["Income"]).Range["B3"].Formula);
            Assert.Equal(XlCalculation.xlCalculationAutomatic, _app.Calculation);
            Assert.True(_app.DisplayAlerts);
        }

        [Fact]
        public void SomeSheetsAsXlsLeaveOutTheRestAndTheCustomXml()
        {
            WorkbookPublisher.ChangeFormulaeToValues = false;
            var copy = Reopen(WorkbookPublisher.GetXLSStream(Sheets("Income")));

            Assert.Equal(1, copy.Worksheets.Count);
            Assert.Equal(XlFileFormat.xlExcel8, copy.FileFormat);
            Assert.Equal("=B1-B2", ((Worksheet)copy.Worksheets[1]).Range["B3"].Formula);
            Assert.Equal(0, copy.CustomXMLParts.Count);
        }

        [Fact]
        public void HtmlAndPdfShowTheSheetsCells()
        {
            string html = Encoding.UTF8.GetString(WorkbookPublisher.GetHTMLStream(_book.Worksheets["Income"]));
            Assert.Contains("<td>Sales</td><td>1200</td>", html);

            byte[] pdf = WorkbookPublisher.GetPDFStream(_book.Worksheets["Balance"]);
            string text = Encoding.ASCII.GetString(pdf);
            Assert.StartsWith("%PDF", text);
            Assert.Contains("(Assets)", text);
            Assert.Equal(XlCalculation.xlCalculationAutomatic, _app.Calculation);
            // Only the source workbook is left open.
            Assert.Equal(1, _app.Workbooks.Count);
        }

        [Fact]
        public void AnEmptySheetListFailsBeforeChangingAnything()
        {
            _app.Calculation = XlCalculation.xlCalculationSemiautomatic;
            Assert.ThrowsAny<Exception>(() => WorkbookPublisher.GetMHTStream(new List<object>()));
            Assert.Equal(XlCalculation.xlCalculationSemiautomatic, _app.Calculation);
        }
    }
}

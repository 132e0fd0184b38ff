using System;
using System.IO;
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using S = DocumentFormat.OpenXml.Spreadsheet;
using MIMEBEX;
using Xunit;

namespace MimebexTests
{
    public class WorkbookTests
    {
        static string NewWorkbook()
        {
            string path = Path.Combine(Path.GetTempPath(), "mimebex_" + Guid.NewGuid().ToString("N") + ".xlsx");
            using (var doc = SpreadsheetDocument.Create(path, SpreadsheetDocumentType.Workbook))
            {
                var wbPart = doc.AddWorkbookPart();
                wbPart.Workbook = new S.Workbook();
                // Excel names its sheet relationships "rId<n>", which Worksheet.Index reads.
                var wsPart = wbPart.AddNewPart<WorksheetPart>("rId1");
                wsPart.Worksheet = new S.Worksheet(new S.SheetData());
                wbPart.Workbook.AppendChild(new S.Sheets(new S.Sheet { Id = wbPart.GetIdOfPart(wsPart), SheetId = 1, Name = "Data" }));
                wbPart.Workbook.Save();
                // Excel always writes the core document properties.
                using (var w = new StreamWriter(doc.AddCoreFilePropertiesPart().GetStream()))
                    w.Write("<cp:coreProperties xmlns:cp=\"http://schemas.openxmlformats.org/package/2006/metadata/core-properties\" xmlns:dc=\"http://purl.org/dc/elements/1.1/\"><dc:creator>test</dc:creator></cp:coreProperties>");
            }
            return path;
        }

        [Fact]
        public void CellsWrittenAreReadBackByMimebexAndOpenXml()
        {
            string path = NewWorkbook();
            try
            {
                // Created by its COM name, as BICore does.
                dynamic app = Microsoft.VisualBasic.Interaction.CreateObject("MIMEBEX.ExcelOpenXML");
                var wb = (MIMEBEX.Workbook)app.OpenWorkbook(path);
                var ws = wb.Sheets[1];
                Assert.Equal("Data", ws.Name);
                ws[1, 1].Value = "Region";
                ws[1, 2].Value = "Sales";
                ws[2, 1].Value = "North";
                ws[2, 2].Value = 125.5;
                wb.Save();
                wb.Close();

                var wb2 = new ExcelOpenXML().OpenWorkbook(path);
                Assert.Equal("Region", Convert.ToString(wb2.Sheets[1][1, 1].Value));
                Assert.Equal(125.5, Convert.ToDouble(wb2.Sheets[1][2, 2].Value));
                wb2.Close();

                using (var doc = SpreadsheetDocument.Open(path, false))
                {
                    var rows = doc.WorkbookPart.WorksheetParts.First().Worksheet.Descendants<S.Row>().ToList();
                    Assert.Equal(2, rows.Count);
                    Assert.Equal(2, rows[1].Elements<S.Cell>().Count());
                }
            }
            finally { File.Delete(path); }
        }

        // A workbook with the one cell style Excel always writes, so dates can be given a style.
        static string NewStyledWorkbook()
        {
            string path = NewWorkbook();
            using (var doc = SpreadsheetDocument.Open(path, true))
            {
                using (var w = new StreamWriter(doc.WorkbookPart.AddNewPart<WorkbookStylesPart>().GetStream()))
                    w.Write("<styleSheet xmlns=\"http://schemas.openxmlformats.org/spreadsheetml/2006/main\"><fonts count=\"1\"><font/></fonts><fills count=\"1\"><fill/></fills>"
                        + "<borders count=\"1\"><border/></borders><cellStyleXfs count=\"1\"><xf numFmtId=\"0\" fontId=\"0\" fillId=\"0\" borderId=\"0\"/></cellStyleXfs>"
                        + "<cellXfs count=\"1\"><xf numFmtId=\"0\" fontId=\"0\" fillId=\"0\" borderId=\"0\" xfId=\"0\"/></cellXfs></styleSheet>");
            }
            return path;
        }

        static string CellText(string path, string cell)
        {
            using (var doc = SpreadsheetDocument.Open(path, false))
                return doc.WorkbookPart.WorksheetParts.First().Worksheet.Descendants<S.Cell>().Single(c => c.CellReference == cell).CellValue.Text;
        }

        // Under a culture with a decimal comma, numbers and dates are still stored as the file
        // format wants them, and a date comes back as written.
        [Fact]
        public void NumbersAndDatesAreStoredWithADecimalPointInEveryCulture()
        {
            string path = NewStyledWorkbook();
            var culture = System.Threading.Thread.CurrentThread.CurrentCulture;
            var date = new DateTime(2024, 3, 15, 12, 0, 0);
            try
            {
                System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("de-DE");
                var wb = new ExcelOpenXML().OpenWorkbook(path);
                wb.Sheets[1][1, 1].Value = 125.5;
                wb.Sheets[1][1, 2].Value = date;
                wb.Save();
                wb.Close();

                Assert.Equal("125.5", CellText(path, "A1"));
                Assert.Equal("45366.5", CellText(path, "B1"));
                var wb2 = new ExcelOpenXML().OpenWorkbook(path);
                Assert.Equal(date, wb2.Sheets[1][1, 2].Value);
                wb2.Close();
            }
            finally
            {
                System.Threading.Thread.CurrentThread.CurrentCulture = culture;
                File.Delete(path);
            }
        }

        // After SaveAs the workbook is the new file: later edits and saves go there.
        [Fact]
        public void AfterSaveAsLaterSavesGoToTheNewFile()
        {
            string path = NewWorkbook();
            string copy = Path.ChangeExtension(path, ".copy.xlsx");
            try
            {
                var wb = new ExcelOpenXML().OpenWorkbook(path);
                wb.Sheets[1][1, 1].Value = 1;
                wb.SaveAs(copy);
                wb.Sheets[1][2, 1].Value = 2;
                wb.Save();
                wb.Close();

                Assert.Equal("2", CellText(copy, "A2"));
                using (var doc = SpreadsheetDocument.Open(path, false))
                    Assert.DoesNotContain(doc.WorkbookPart.WorksheetParts.First().Worksheet.Descendants<S.Cell>(), c => c.CellReference == "A2");
            }
            finally { File.Delete(path); File.Delete(copy); }
        }

        [Fact]
        public void OpeningAMissingWorkbookFails()
        {
            Assert.ThrowsAny<Exception>(() => new ExcelOpenXML().OpenWorkbook(Path.Combine(Path.GetTempPath(), "no_such_book.xlsx")));
        }
    }
}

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

        [Fact]
        public void OpeningAMissingWorkbookFails()
        {
            Assert.ThrowsAny<Exception>(() => new ExcelOpenXML().OpenWorkbook(Path.Combine(Path.GetTempPath(), "no_such_book.xlsx")));
        }
    }
}

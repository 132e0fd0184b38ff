using Excel = Microsoft.Office.Interop.Excel;
using Xunit;

namespace PLDRILL.Tests
{
    // The Quick Pivot form hands its source range and typed target cell to QuickPivot.
    public class QuickPivotTests
    {
        [Fact]
        public void ATargetInColumnRIsPlacedThere()
        {
            var app = new Excel.Application();
            var book = app.Workbooks.Add();
            var data = (Excel.Worksheet)book.Worksheets[1];
            data.Name = "Data";
            data.Cells[1, 1].Value = "Region"; data.Cells[1, 2].Value = "Amount";
            data.Cells[2, 1].Value = "North"; data.Cells[2, 2].Value = 10;
            data.Cells[3, 1].Value = "South"; data.Cells[3, 2].Value = 20;

            modExcelExtensions.QuickPivot(ref book, "Data!$A$1:$B$3", "Data!R5", "PT1", new object[] { "Region" }, null, null, new object[] { "Amount" });

            var pt = (Excel.PivotTable)data.PivotTables("PT1");
            Assert.Equal(new[] { 5, 18 }, new[] { pt.TableRange1.Row, pt.TableRange1.Column });

            // an R1C1 target still names row and column
            modExcelExtensions.QuickPivot(ref book, "Data!$A$1:$B$3", "Data!R8C2", "PT2", new object[] { "Region" }, null, null, new object[] { "Amount" });
            pt = (Excel.PivotTable)data.PivotTables("PT2");
            Assert.Equal(new[] { 8, 2 }, new[] { pt.TableRange1.Row, pt.TableRange1.Column });
        }
    }
}

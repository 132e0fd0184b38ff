using Xunit;
using Excel = Microsoft.Office.Interop.Excel;

public class MapperTests
{
    [Fact]
    public void MapperRunAddsTheGroupColumnAndKeepsItsLabelsInTheDocumentProperties()
    {
        var wb = new Excel.Application().Workbooks.Add();
        var raw = (Excel.Worksheet)wb.Worksheets[1];
        raw.Range["A1"].Value = "Account";
        raw.Range["A2"].Value = "4000";
        raw.Range["B1"].Value = "Category";
        raw.Names.Add("RawData", raw.Range["A1:B2"]);
        raw.Names.Add("Category", raw.Range["B:B"]);

        // No category is left unmapped, so the dialog is not shown.
        object book = wb;
        Assert.Equal("", new ExcelDesignerSIAddin.Custom().MapAccountCategories(ref book, null, "Category", "Group", 1));
        Assert.Equal("Group", raw.Range["C1"].Value);
        Assert.Equal(3, raw.Range["Group"].Column);
        Assert.Equal("Category", wb.CustomDocumentProperties["EvdaviaMapper_MapColumnName"].Value);
        Assert.Equal("Group", wb.CustomDocumentProperties["EvdaviaMapper_NewColumnMappedName"].Value);
    }
}

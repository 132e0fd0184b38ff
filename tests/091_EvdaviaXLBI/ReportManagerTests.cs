using System;
using System.Collections.Generic;
using System.Linq;
using Evdavia.XLBI;
using Xunit;
using Excel = Microsoft.Office.Interop.Excel;

public class ReportManagerTests
{
    static Excel.Workbook NewBook() => new Excel.Application().Workbooks.Add();

    [Fact]
    public void UnlicensedWorkbookIsRefused()
    {
        var wb = NewBook();
        Assert.False(SecurityChecker.IsGenieAllowedForWorkbook(wb));
        wb.Names.Add("ENG_BI_LBI", "=\"ABCD\"");
        wb.Names.Add("ENG_BI_TLA3", "=\"1;2;3\"");
        Assert.False(SecurityChecker.IsGenieAllowedForWorkbook(wb));
        Assert.Throws<GenieWorkbookNotLicensedException>(() => SecurityChecker.AssertGenieAllowedForWorkbook(wb));
    }

    [Fact]
    public void LayoutIsSavedListedCopiedAndDeleted()
    {
        var wb = NewBook();
        var mgr = new ReportManager(wb);
        mgr.GetNewReport("Sales").SaveToWorkbook(wb);
        mgr.GetNewReport("Costs").SaveToWorkbook(wb);
        Assert.Equal(new[] { "Costs", "Sales" }, Sorted(mgr.GetReportNameList()));

        mgr.CopyReport("Sales", "Sales 2").SaveToWorkbook(wb);
        Assert.Equal("Sales 2", mgr.GetExistingReport("Sales 2").Name);
        mgr.DeleteReport("sales");
        Assert.Equal(new[] { "Costs", "Sales 2" }, Sorted(mgr.GetReportNameList()));
    }

    [Fact]
    public void CopyAndDeleteCheckTheNames()
    {
        var wb = NewBook();
        var mgr = new ReportManager(wb);
        mgr.GetNewReport("Sales").SaveToWorkbook(wb);
        Assert.Contains("already exists", Assert.ThrowsAny<Exception>(() => mgr.CopyReport("Sales", "SALES")).Message);
        Assert.Contains("doesn't exist", Assert.ThrowsAny<Exception>(() => mgr.CopyReport("Nope", "New")).Message);
        Assert.Contains("doesn't exist", Assert.ThrowsAny<Exception>(() => mgr.DeleteReport("Nope")).Message);
    }

    [Fact]
    public void ColumnSetReadsTheNamedDataSheet()
    {
        var wb = NewBook();
        var first = (Excel.Worksheet)wb.Worksheets[1];
        var data = (Excel.Worksheet)wb.Worksheets.Add(Type.Missing, first);
        data.Name = "Data";
        first.Range["A1"].Value = "CODE"; wb.Names.Add("CODE", "=" + first.Name + "!$A$1"); wb.Names.Add(first.Name + "!RawDataCols", "=" + first.Name + "!$A$1");
        data.Range["A1"].Value = "AMT"; wb.Names.Add("AMT", "=Data!$A$1");
        data.Range["B1"].Value = "QTY"; wb.Names.Add("QTY", "=Data!$B$1"); wb.Names.Add("Data!RawDataCols", "=Data!$A$1:$B$1");

        Assert.Equal(new[] { "AMT", "QTY" }, new ColumnSet(wb, "Data").DataColumns.Select(c => c.Name).ToArray());
        Assert.Equal(new[] { "CODE" }, new ColumnSet(wb, "").DataColumns.Select(c => c.Name).ToArray());
    }

    [Fact]
    public void SheetHelpersFindTitlesPastAGapAndNameAMissingSheet()
    {
        object wb = NewBook();
        var sheet = (Excel.Worksheet)((Excel.Workbook)wb).Worksheets[1];
        sheet.Range["A1"].Value = "CODE";
        sheet.Range["C1"].Value = "QTY";
        Assert.Equal("3", modExcelUtilities.LocateCol(ref wb, sheet.Name, "QTY"));
        Assert.Contains("[Nope]", Assert.ThrowsAny<Exception>(() => modExcelUtilities.DoesSheetExist(ref wb, "Nope", true)).Message);
    }

    [Fact]
    public void FirstStoredPartWithTheIdIsFound()
    {
        var wb = NewBook();
        wb.CustomXMLParts.Add("<part id=\"X1\" n=\"first\"/>");
        wb.CustomXMLParts.Add("<part id=\"x1\" n=\"second\"/>");
        Assert.Contains("first", (string)((dynamic)modXLBI.GetCustomXMLPartForSerialisedXLBIObject(wb, "X1")).XML);
    }

    static string[] Sorted(List<string> l) { l.Sort(StringComparer.Ordinal); return l.ToArray(); }
}

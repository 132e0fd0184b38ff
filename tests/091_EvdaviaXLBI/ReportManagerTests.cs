using System;
using System.Collections.Generic;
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

    static string[] Sorted(List<string> l) { l.Sort(StringComparer.Ordinal); return l.ToArray(); }
}

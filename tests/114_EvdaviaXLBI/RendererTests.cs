using Evdavia.XLBI;
using Xunit;
using Excel = Microsoft.Office.Interop.Excel;

public class RendererTests
{
    // A workbook with a saved layout and a row set, as the designer leaves it.
    static Excel.Workbook BookWithLayout()
    {
        var wb = new Excel.Application().Workbooks.Add();
        var rows = new RowSet { Name = "Accounts" };
        rows.AddRow(new RowSetDataRow("Sales", "4000 TO 4999", RowSetDataRow.DataLinkTypes.rule, "") { RowCode = "R1" });
        rows.AddRow(new RowSetDataRow("Costs", "5000 TO 5999", RowSetDataRow.DataLinkTypes.rule, "") { RowCode = "R2" });
        rows.SaveToWorkbook(wb);
        var report = new ReportManager(wb).GetNewReport("Profit");
        report.AddGroupByColumn(new ReportColumn { Name = "Accounts" });
        report.SaveToWorkbook(wb);
        return wb;
    }

    [Fact]
    public void RendererRefusesAnUnlicensedWorkbookAndWritesNothing()
    {
        var wb = BookWithLayout();
        var app = wb.Application;
        int sheets = wb.Worksheets.Count;
        var renderer = new RDAExcelReportRenderer();
        Assert.Throws<GenieWorkbookNotLicensedException>(() => renderer.RenderReport(wb, "Profit", false));
        Assert.Equal(sheets, wb.Worksheets.Count);
        Assert.True(app.Interactive);
        Assert.StartsWith("ERROR", renderer.RunInfo);
    }

    [Fact]
    public void RefresherLeavesSheetsTheRendererDidNotMake()
    {
        var wb = BookWithLayout();
        var sheet = (Excel.Worksheet)wb.Worksheets[1];
        sheet.Range["A1"].Value = "Account";
        sheet.Range["A2"].Value = "4000";
        new WorkbookDataRefresher(wb).RefreshWorkbookData();
        Assert.Equal("4000", sheet.Range["A2"].Value);
        Assert.False(WorkbookInspector.WasWorksheetGeneratedByGenie(wb, sheet.Name));
    }

    [Fact]
    public void GlobalDistinctListIsAValidTextNameForADoubleQuotedDelimiter()
    {
        var wb = new Excel.Application().Workbooks.Add();
        var sheet = (Excel.Worksheet)wb.Worksheets[1];
        sheet.Range["A1"].Value = "Product";
        sheet.Range["A2"].Value = "5\" Pipe";
        sheet.Range["A3"].Value = "Valve";
        sheet.Range["A4"].Value = "Valve";
        sheet.Names.Add("Product", sheet.Range["A1:A4"]);
        var columns = new ColumnSet { GlobalReportVariables = new[] { new ReportVariable { Name = "@@GLOBAL_PRODUCTS", Calculation = "DISTINCTLIST($$SOURCE.Product, \"; \")" } } };

        modRender.SetUpGlobalNamedRangeReportVariables(wb, columns, sheet);

        Assert.Equal("=\"5\"\" Pipe; Valve\"", wb.Names.Item("XLGENIE_GLOBAL_PRODUCTS").RefersTo);
    }

    [Fact]
    public void RowCalculationWithOperandsDifferingOnlyInCaseIsRewritten()
    {
        // Row codes are matched case-sensitively, so R1 and r1 are two rows of one calculation.
        var rewrite = System.Threading.Tasks.Task.Run(() => new ExpressionProcessor("R1-r1").ReplaceOperandWithValue("R1", "R12C[0]"));
        Assert.True(rewrite.Wait(10000), "the tokenizer did not finish");
        Assert.Equal("R12C[0]-r1", rewrite.Result);
    }
}

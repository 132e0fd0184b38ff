using System.Collections.Generic;
using Evdavia.XLBI;
using Xunit;
using Excel = Microsoft.Office.Interop.Excel;

public class StringTemplateTests
{
    [Fact]
    public void TemplateOnAFreshBookMakesItsEvaluationSheetAndTakesTheFirstValue()
    {
        var wb = new Excel.Application().Workbooks.Add();
        var data = (Excel.Worksheet)wb.Worksheets[1];
        data.Range["B1"].Value = "Company";
        data.Range["B2"].Value = "Abbey Ltd";
        var vars = new List<ReportVariable> { new ReportVariable { Name = "@@CO", Calculation = "FIRSTVALUEOF($$SOURCE.B:B)" } };

        Assert.Equal("Sales of Abbey Ltd", StringTemplateEvaluator.EvaluateStringTemplate(wb, data.Name, "Sales of {@@CO}", vars));
        Assert.Equal(Excel.XlSheetVisibility.xlSheetVeryHidden, ((Excel.Worksheet)wb.Worksheets["ALXLBIEVALUATION"]).Visible);
    }
}

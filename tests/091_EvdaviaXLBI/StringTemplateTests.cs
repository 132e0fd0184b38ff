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
        Assert.Equal("Sales of Abbey Ltd", StringTemplateEvaluator.EvaluateStringTemplate(wb, data.Name, "Sales of {@@co}", vars));
    }

    [Fact]
    public void VariableFormulaTakesEveryNestedVariableAndAQuotedSheet()
    {
        Variable V(string name, string calc) => new Variable { Name = name, Calc = calc };
        var list = new List<Variable> { V("@@TOTAL", "@@A+@@B"), V("@@X", "@@TOTAL*2"), V("@@A", "1"), V("@@B", "SUM($$SOURCE.B:B)") };
        Assert.Equal("1+SUM(Data!B:B)*2", VariableEvaluator.GetVariableExcelFormula("Data", list[1], list));
        Assert.Equal("1+SUM('2024 Data'!B:B)*2", VariableEvaluator.GetVariableExcelFormula("2024 Data", list[1], list));
    }

    [Fact]
    public void UnclosedStringIsKept()
    {
        var tok = new StringTokenizer("'a' & 'b", "'", "''");
        Assert.Equal("'a' & 'b", tok.GetUntokenizedExpressionFromExpressionUsingCurrentTokens(tok.ExpressionTokenized));
    }
}

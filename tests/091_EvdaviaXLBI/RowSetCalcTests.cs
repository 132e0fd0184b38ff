using System.Collections.Generic;
using System.Linq;
using Evdavia.XLBI;
using Xunit;

public class RowSetCalcTests
{
    static List<RowSetRowBase> Rows() => new List<RowSetRowBase>
    {
        new RowSetDataRow("Sales", "4000 TO 4999", RowSetDataRow.DataLinkTypes.rule, "") { RowCode = "R1" },
        new RowSetDataRow("Costs", "5000 TO 5999", RowSetDataRow.DataLinkTypes.rule, "") { RowCode = "R2" },
        new RowSetCalcRow("Margin", "@R1@-@R2@") { RowCode = "R3" },
    };

    [Fact]
    public void CalcRowFindsTheRowsItUses()
    {
        var rows = Rows();
        var parser = new RowSetCalcParser(rows);
        var calc = ((RowSetCalcRow)rows[2]).Calculation;
        Assert.True(parser.Parse(calc).Success);
        Assert.Equal(new[] { "R1", "R2" }, parser[calc].Select(r => r.RowCode).ToArray());
        Assert.Equal(new[] { "R2" }, parser["(@R2@*2)/@R2@"].Select(r => r.RowCode).ToArray());
    }

    [Theory]
    [InlineData("@R1@+@R9@")]
    [InlineData("(@R1@+@R2@")]
    [InlineData("@R1@+")]
    [InlineData("@R1@(@R2@)")]
    public void BadCalcIsReported(string calc)
    {
        var result = new RowSetCalcParser(Rows()).Parse(calc);
        Assert.False(result.Success);
        Assert.NotEmpty(result.Errors);
    }

    [Fact]
    public void DataRowUsedInACalcIsNotDeleted()
    {
        var set = new RowSet();
        var rows = Rows();
        rows.ForEach(set.AddRow);
        Assert.Throws<System.Exception>(() => set.DeleteRow(rows[0]));
        Assert.Equal(3, set.Rows.Length);
    }

    [Fact]
    public void CalcColumnsThatNameEachOtherStillGiveTheirDataColumns()
    {
        var cs = new ColumnSet();
        var amt = cs.GetNewDataColumn(); amt.Name = "AMT";
        var a = cs.GetNewCalcColumn(); a.Name = "A"; a.Calculation = "B+AMT";
        var b = cs.GetNewCalcColumn(); b.Name = "B"; b.Calculation = "A*2";
        var parser = new ColumnCalculationParser(new List<ColumnBase> { amt, a, b }, ColumnCalculationParser.ColumnPropertyUsedInCalc.ColumnName);
        Assert.Equal(new[] { "AMT" }, ((List<StaticColumn>)parser.GetAllDataColumnsForCalc("A")).Select(c => c.Name).ToArray());
    }
}

using System;
using System.Linq;
using ValmeVex.Data.MemoryDB;
using ValmeVex.Diagnostics;
using Xunit;

public class DatabaseTests
{
    class FixedMemory : IMemoryInfo
    {
        public long Percentage;
        public long GetPercentageOfMaxRamUsed() => Percentage;
    }

    static Database NewLedger(IMemoryInfo mem = null)
    {
        var db = new Database(mem ?? new FixedMemory());
        var acc = db.AddTable("Accounts", new[] { "AccountKey", "Account", "Category" }, new[] { typeof(string), typeof(string), typeof(string) });
        acc.AddRow(new object[] { "1", "1000-00", "Assets" });
        acc.AddRow(new object[] { "2", "1100-00", "Assets" });
        acc.AddRow(new object[] { "3", "4000-00", "Income" });
        var bal = db.AddTable("Balances", new[] { "AccountKey", "Period", "Amount" }, new[] { typeof(string), typeof(string), typeof(double) });
        bal.AddRow(new object[] { "1", "1", 10.0 });
        bal.AddRow(new object[] { "1", "2", 5.0 });
        bal.AddRow(new object[] { "2", "1", 7.0 });
        bal.AddRow(new object[] { "3", "1", -20.0 });
        bal.AddRow(new object[] { "9", "1", 99.0 });
        return db;
    }

    [Fact]
    public void JoinWhereGroupBySumsPerCategory()
    {
        var rs = NewLedger().SELECT.COLUMN("Accounts", "Category").SUM("Balances", "Amount").AS("Total").
            FROM("Balances").
            INNERJOIN("Accounts").ON.COLUMN("Balances", "AccountKey").EQUALSTO.COLUMN("Accounts", "AccountKey").
            WHERE.COLUMN("Balances", "Period").IN(new object[] { "1" }).
            GROUPBY.COLUMN("Accounts", "Category").Execute();
        var totals = rs.Rows.ToDictionary(r => (string)r.Values[0], r => Convert.ToDouble(r.Values[1]));
        Assert.Equal(new[] { "Category", "Total" }, rs.ColumnNames);
        Assert.Equal(2, totals.Count);
        Assert.Equal(17.0, totals["Assets"]);
        Assert.Equal(-20.0, totals["Income"]);
    }

    [Fact]
    public void LeftJoinKeepsRowsWithoutMatch()
    {
        var rs = NewLedger().SELECT.COLUMN("Balances", "AccountKey").COLUMN("Accounts", "Account").
            FROM("Balances").
            LEFTJOIN("Accounts").ON.COLUMN("Balances", "AccountKey").EQUALSTO.COLUMN("Accounts", "AccountKey").Execute();
        Assert.Equal(5, rs.Rows.Count);
        Assert.Null(rs.Rows.Single(r => (string)r.Values[0] == "9").Values[1]);
    }

    [Fact]
    public void TableSumFiltersOnEveryColumn()
    {
        var bal = NewLedger().GetTable("balances");
        Assert.Equal(15.0, bal.SUM("Amount").WHERE().IsEqual("AccountKey", "1").Execute());
        Assert.Equal(17.0, bal.SUM("Amount").WHERE().IsIn("AccountKey", new[] { "1", "2" }).AND().IsEqual("Period", "1").Execute());
    }

    [Fact]
    public void SerializerRoundTripKeepsNullApartFromEmpty()
    {
        var rs = new Factory().NewResultSet(new[] { "A", "B" });
        rs.AddRow(new object[] { "", null });
        rs.AddRow(new object[] { 3, "x" });
        var back = Serializer.DeserializeXMLToResultSet(Serializer.SerializeResultSetToXML(rs));
        Assert.Equal(new[] { "A", "B" }, back.ColumnNames);
        Assert.Equal(new object[] { "", null }, back.Rows[0].Values);
        Assert.Equal(new object[] { "3", "x" }, back.Rows[1].Values);
    }

    [Fact]
    public void MemoryAboveMaximumWarnsWhenAnIndexIsBuilt()
    {
        var mem = new FixedMemory { Percentage = 80 };
        var db = NewLedger(mem);
        int warnings = 0;
        db.AboveThresholdWarning += () => warnings++;
        db.GetTable("Balances").SUM("Amount").WHERE().IsEqual("AccountKey", "1").Execute();
        Assert.True(warnings > 0);
    }

    [Fact]
    public void TableNamesDifferingOnlyByCaseAreRefused()
    {
        var db = NewLedger();
        Assert.Throws<ArgumentException>(() => db.AddTable("ACCOUNTS", new[] { "X" }, new[] { typeof(string) }));
    }
}

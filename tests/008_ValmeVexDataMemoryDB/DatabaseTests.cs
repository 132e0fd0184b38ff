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

    // A ledger whose periods and amounts are whole numbers.
    static Database NewWholeNumberLedger()
    {
        var db = new Database(new FixedMemory());
        var bal = db.AddTable("Balances", new[] { "AccountKey", "Period", "Amount" }, new[] { typeof(string), typeof(int), typeof(int) });
        bal.AddRow(new object[] { "1", 1, 10 });
        bal.AddRow(new object[] { "1", 2, 5 });
        bal.AddRow(new object[] { "2", 1, 7 });
        return db;
    }

    [Fact]
    public void TableSumAddsWholeNumbersWithOrWithoutAFilter()
    {
        var bal = NewWholeNumberLedger().GetTable("Balances");
        Assert.Equal(15.0, bal.SUM("Amount").WHERE().IsEqual("AccountKey", "1").Execute());
        Assert.Equal(22.0, bal.SUM("Amount").Execute());
    }

    [Fact]
    public void RowAddedAfterAFilteredSumIsSummedToo()
    {
        var bal = NewLedger().GetTable("Balances");
        Assert.Equal(15.0, bal.SUM("Amount").WHERE().IsEqual("AccountKey", "1").Execute());
        bal.AddRow(new object[] { "1", "3", 2.0 });
        Assert.Equal(17.0, bal.SUM("Amount").WHERE().IsEqual("AccountKey", "1").Execute());
    }

    [Fact]
    public void WhereInTakesWholeNumberValues()
    {
        var rs = NewWholeNumberLedger().SELECT.COLUMN("AccountKey").COLUMN("Amount").FROM("Balances").
            WHERE.COLUMN("Balances", "Period").IN(new object[] { 1 }).Execute();
        Assert.Equal(new[] { "1", "2" }, rs.Rows.Select(r => (string)r.Values[0]).OrderBy(k => k));
    }

    [Fact]
    public void GroupBySumAddsWholeNumbers()
    {
        var db = NewWholeNumberLedger();
        db.AddTable("Accounts", new[] { "AccountKey", "Category" }, new[] { typeof(string), typeof(string) }).AddRow(new object[] { "1", "Assets" });
        var rs = db.SELECT.COLUMN("Accounts", "Category").SUM("Balances", "Amount").AS("Total").
            FROM("Balances").
            INNERJOIN("Accounts").ON.COLUMN("Balances", "AccountKey").EQUALSTO.COLUMN("Accounts", "AccountKey").
            WHERE.COLUMN("Balances", "AccountKey").IN(new object[] { "1", "2" }).
            GROUPBY.COLUMN("Accounts", "Category").Execute();
        Assert.Equal(15.0, Convert.ToDouble(rs.Rows.Single().Values[1]));
    }

    [Fact]
    public void SingleTableGroupBySumsPerPeriod()
    {
        var rs = NewLedger().SELECT.COLUMN("Period").SUM("Amount").AS("Total").FROM("Balances").GROUPBY.COLUMN("Period").Execute();
        Assert.Equal(new[] { "1:96", "2:5" }, rs.Rows.Select(r => r.Values[0] + ":" + Convert.ToDouble(r.Values[1])).OrderBy(v => v));
    }

    // A column named without its table after an alias still lines up with its own table.
    [Fact]
    public void ColumnAfterAnAliasKeepsItsTable()
    {
        var rs = NewLedger().SELECT.COLUMN("Accounts", "Category").AS("Cat").COLUMN("Period").COLUMN("Accounts", "Account").
            FROM("Balances").
            INNERJOIN("Accounts").ON.COLUMN("Balances", "AccountKey").EQUALSTO.COLUMN("Accounts", "AccountKey").
            WHERE.COLUMN("Balances", "AccountKey").IN(new object[] { "2" }).Execute();
        Assert.Equal(new object[] { "Assets", "1", "1100-00" }, rs.Rows.Single().Values);
    }

    // Reads above the reclaim threshold a given number of times, then falls back to nothing.
    class ReclaimOnce : IMemoryInfo
    {
        public int HighReads;
        public long GetPercentageOfMaxRamUsed() => HighReads-- > 0 ? 60 : 0;
    }

    // Memory above the reclaim threshold drops the least recently used index: one used since it
    // was built outlives one that was not, and a newly built index counts as the latest used.
    [Fact]
    public void ReclaimDropsTheLeastRecentlyUsedIndex()
    {
        var mem = new ReclaimOnce();
        var db = NewLedger(mem);
        var bal = db.GetTable("Balances");
        Func<string, bool> has = key => { try { return ((ITableInternals)bal).GetIndexByKey(key) != null; } catch (System.Collections.Generic.KeyNotFoundException) { return false; } };
        bal.SUM("Amount").WHERE().IsEqual("AccountKey", "1").Execute();
        bal.SUM("Amount").WHERE().IsEqual("Period", "1").Execute();
        bal.SUM("Amount").WHERE().IsEqual("AccountKey", "2").Execute();

        mem.HighReads = 2;
        bal.SUM("Amount").WHERE().IsEqual("Amount", "5").Execute();
        Assert.False(has("PERIOD"));
        Assert.True(has("ACCOUNTKEY"));

        mem.HighReads = 2;
        bal.SUM("Amount").WHERE().IsEqual("AccountKey", "1").AND().IsEqual("Period", "1").Execute();
        Assert.False(has("ACCOUNTKEY"));
        Assert.True(has("AMOUNT"));
    }

    [Fact]
    public void TableNamesDifferingOnlyByCaseAreRefused()
    {
        var db = NewLedger();
        Assert.Throws<ArgumentException>(() => db.AddTable("ACCOUNTS", new[] { "X" }, new[] { typeof(string) }));
    }
}

using System;
using System.Data;
using System.Data.Odbc;
using System.IO;
using System.Linq;
using Evdavia.UNISQL;
using SQL_Planner;
using SQL_Planner.SQL_Execution;
using Xunit;

public class SQLExecuterTests
{
    // A source database over the ODBC data host, and the extractor application's "running" marks.
    static string MakeSource()
    {
        string file = Path.Combine(Path.GetTempPath(), "src_" + Guid.NewGuid().ToString("N") + ".db");
        using (var c = new OdbcConnection("Driver=SQLite3;Database=" + file))
        {
            c.Open();
            foreach (string sql in new[] {
                "CREATE TABLE Emp (EmpId INTEGER, Name TEXT, DeptId INTEGER, Salary DOUBLE)",
                "CREATE TABLE Dept (DeptId INTEGER, DeptName TEXT)",
                "INSERT INTO Emp VALUES (1,'Ann',10,100.0)", "INSERT INTO Emp VALUES (2,'Bob',10,200.0)",
                "INSERT INTO Emp VALUES (3,'Cid',20,50.0)", "INSERT INTO Dept VALUES (10,'Sales')", "INSERT INTO Dept VALUES (20,'Ops')" })
                new OdbcCommand(sql, c).ExecuteNonQuery();
        }
        string ret = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + @"\Sage_Insight\ReturnData\";
        Directory.CreateDirectory(ret);
        File.WriteAllText(ret + "VPLIBX.PAY", ""); File.WriteAllText(ret + "VPLIBX.vix", "");
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + @"\Sage_Insight\SourceData\");
        return "Driver=SQLite3;Database=" + file;
    }

    [Fact]
    public void TokenScanner2_SplitsKeywordsNamesAndLiterals()
    {
        var tokens = new TokenScanner2().Parse("SELECT Emp.Name FROM Emp WHERE Emp.Salary >= 100.5 AND Emp.Name <> 'O''Hara'");
        var words = tokens.Where(t => t.GetType().Name != "WhiteSpaceSequence").Select(t => t.GetType().Name + ":" + t.AtePortion).ToArray();
        Assert.Contains("SELECT:SELECT", words);
        Assert.Contains("NumberLiteral:100.5", words);
        Assert.Contains("SingleQuoteStringLiteral:'O''Hara'", words);
        Assert.Contains("Comparator:>=", words);

        // A month-first #date# is read as such on a day-first machine when written out for the worker database.
        var date = new TokenScanner2().Parse("#02/13/2024#").Single();
        var culture = System.Threading.Thread.CurrentThread.CurrentCulture;
        System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("en-GB");
        Utilities.CurrentSQLExecutionContext = Utilities.SQLExecutionContext.WorkerDB;
        try { Assert.Equal("{ts '2024-02-13 00:00:00'}", date.ToString()); }
        finally { Utilities.CurrentSQLExecutionContext = Utilities.SQLExecutionContext.Native; System.Threading.Thread.CurrentThread.CurrentCulture = culture; }
    }

    [Fact]
    public void Execute_Union_ReturnsRowsOfBothSelects()
    {
        var dt = (DataTable)new SQLExecuter(MakeSource(), false).Execute("SELECT Emp.Name FROM Emp UNION SELECT Dept.DeptName FROM Dept");
        Assert.Equal(5, dt.Rows.Count);
    }

    [Fact]
    public void Execute_BadHints_Throws()
    {
        var e = Assert.Throws<Exception>(() => new SQLExecuter(MakeSource(), false).Execute("<hints><workertables>SELECT Emp.Name FROM Emp"));
        Assert.StartsWith("Error processing hints", e.Message);
    }

    [Fact]
    public void Hints_AddFilter_LimitsWorkerTable()
    {
        var dt = (DataTable)new SQLExecuter(MakeSource(), false).Execute("<hints><workertables><table name=\"Emp\"><addfilter>Emp.Salary &gt; 60</addfilter></table></workertables></hints>SELECT Emp.Name FROM Emp");
        Assert.Equal(new[] { "Ann", "Bob" }, dt.Rows.Cast<DataRow>().Select(r => (string)r[0]).OrderBy(n => n).ToArray());
    }

    [Fact]
    public void Execute_JoinGroupByOrderBy_ReturnsDataTable()
    {
        var ex = new SQLExecuter(MakeSource(), false);
        var dt = (DataTable)ex.Execute("SELECT Dept.DeptName, SUM(Emp.Salary) AS Total FROM Emp INNER JOIN Dept ON Emp.DeptId = Dept.DeptId GROUP BY Dept.DeptName ORDER BY Dept.DeptName DESC");
        Assert.Equal(2, dt.Rows.Count);
        Assert.Equal("Sales", dt.Rows[0][0]);
        Assert.Equal(300.0, Convert.ToDouble(dt.Rows[0][1]));
        Assert.Equal(50.0, Convert.ToDouble(dt.Rows[1][1]));
    }

    [Fact]
    public void Execute_ReturnADODBRecordset_GivesRowsAsRecordset()
    {
        var ex = new SQLExecuter(MakeSource(), false) { ReturnADODBRecordset = true };
        var rs = (ADODB.Recordset)ex.Execute("SELECT Emp.Name, Emp.Salary FROM Emp WHERE Emp.DeptId = 10");
        Assert.Equal(2, rs.RecordCount);
        rs.MoveFirst();
        var names = new System.Collections.Generic.List<string>();
        while (!rs.EOF) { names.Add((string)rs.Fields["Name"].Value); rs.MoveNext(); }
        Assert.Equal(new[] { "Ann", "Bob" }, names.OrderBy(n => n).ToArray());
    }

    [Theory]
    [InlineData("SELECT Emp.Name AS T FROM Emp", "UNKOWNWord:T", "FROM:FROM")]
    [InlineData("SELECT T.Name FROM Emp T", "UNKOWNWord:T", "Period:.")]
    [InlineData("SELECT Emp.Name FROM Emp WHERE Emp.Salary<>5", "Comparator:<>", "NumberLiteral:5")]
    public void TokenScanner2_KeepsOneLetterWordsApart(string sql, string word, string next)
    {
        var words = new TokenScanner2().Parse(sql).Where(t => t.GetType().Name != "WhiteSpaceSequence").Select(t => t.GetType().Name + ":" + t.AtePortion).ToList();
        Assert.Equal(next, words[words.IndexOf(word) + 1]);
        Assert.Equal(sql.Split(' ').Last().Split('>').Last(), words.Last().Split(':')[1]);
    }

    [Theory]
    [InlineData("SELECT Emp.Name FROM Emp WHERE Emp.Name <> NULL", 0)]
    public void Execute_NullAtTheEnd_IsReadAsNull(string sql, int rows)
    {
        Assert.Equal(rows, ((DataTable)new SQLExecuter(MakeSource(), false).Execute(sql)).Rows.Count);
    }

    [Fact]
    public void Execute_JoinGroupByHaving_KeepsGroupsOverTheLimit()
    {
        var dt = (DataTable)new SQLExecuter(MakeSource(), false).Execute("SELECT Dept.DeptName, SUM(Emp.Salary) AS Total FROM Emp INNER JOIN Dept ON Emp.DeptId = Dept.DeptId GROUP BY Dept.DeptName HAVING SUM(Emp.Salary) > 100");
        Assert.Equal("Sales", Assert.Single(dt.Rows.Cast<DataRow>())[0]);
    }

    [Fact]
    public void Execute_CaseInSelectList_GivesBands()
    {
        var dt = (DataTable)new SQLExecuter(MakeSource(), false).Execute("SELECT Emp.Name, CASE WHEN Emp.Salary > 100 THEN 'High' ELSE 'Low' END AS Band FROM Emp");
        Assert.Equal(new[] { "Ann:Low", "Bob:High", "Cid:Low" }, dt.Rows.Cast<DataRow>().Select(r => r["Name"] + ":" + r["Band"]).OrderBy(n => n).ToArray());
    }

    [Fact]
    public void Execute_OneLetterTableAlias_ReadsTheTable()
    {
        var dt = (DataTable)new SQLExecuter(MakeSource(), false).Execute("SELECT T.Name AS N FROM Emp AS T WHERE T.Salary >= 100");
        Assert.Equal(new[] { "Ann", "Bob" }, dt.Rows.Cast<DataRow>().Select(r => (string)r["N"]).OrderBy(n => n).ToArray());
    }

    [Fact]
    public void Execute_UnparsableClause_Throws()
    {
        var e = Assert.Throws<Exception>(() => new SQLExecuter(MakeSource(), false).Execute("SELECT Emp.Name FROM Emp WHERE Emp.Salary > 1 BETWEEN 2"));
        Assert.StartsWith("Invalid sql query near", e.Message);
    }

    [Theory]
    [InlineData("SELECT Emp.Name, Dept.DeptName FROM Emp LEFT JOIN Dept ON Emp.DeptId = Dept.DeptId AND Emp.Salary > 60")]
    [InlineData("SELECT Emp.Name, Dept.DeptName FROM Dept RIGHT JOIN Emp ON Emp.DeptId = Dept.DeptId AND Emp.Salary > 60")]
    public void Execute_OuterJoin_KeepsPreservedRowsThatFailTheOnCondition(string sql)
    {
        var dt = (DataTable)new SQLExecuter(MakeSource(), false).Execute(sql);
        Assert.Equal(new[] { "Ann:Sales", "Bob:Sales", "Cid:" }, dt.Rows.Cast<DataRow>().Select(r => r["Name"] + ":" + r["DeptName"]).OrderBy(n => n).ToArray());
    }

    [Fact]
    public void Execute_UnionOfFilteredSelects_ReturnsRowsOfEachFilter()
    {
        var dt = (DataTable)new SQLExecuter(MakeSource(), false).Execute("SELECT Emp.Name FROM Emp WHERE Emp.Salary > 60 UNION SELECT Emp.Name FROM Emp WHERE Emp.Salary < 60");
        Assert.Equal(new[] { "Ann", "Bob", "Cid" }, dt.Rows.Cast<DataRow>().Select(r => (string)r[0]).OrderBy(n => n).ToArray());
    }

    [Fact]
    public void Execute_InListWithSpaces_FiltersOnTheList()
    {
        var dt = (DataTable)new SQLExecuter(MakeSource(), false).Execute("SELECT Emp.Name FROM Emp WHERE Emp.DeptId IN (20, 30)");
        Assert.Equal("Cid", Assert.Single(dt.Rows.Cast<DataRow>())[0]);
    }

    [Fact]
    public void PatternParser_BareNowInSelectList_KeepsItsAlias()
    {
        const string sql = "SELECT Emp.Name, NOW Stamp FROM Emp";
        var pp = new PatternParser(sql);
        pp.Parse(new TokenScanner2().Parse(sql));
        Assert.Equal(2, pp.SELECT.Count);
        Assert.Equal("Stamp", Assert.IsType<SQL_Planner.SQL_Patterns._0Arg_Functions._0ArgFunction>(pp.SELECT[1]).Alias);
    }
}

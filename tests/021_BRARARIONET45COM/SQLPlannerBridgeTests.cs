using System;
using System.Collections.Generic;
using System.Data.Odbc;
using System.IO;
using Microsoft.VisualBasic;
using Xunit;

// The planner bridge as a COM client reaches it: the bridge by ProgId, every call late-bound
// (dynamic), the engine's folder written as the callers write it (backslashes; the run maps them).
public class SQLPlannerBridgeTests
{
    static readonly string Here = Path.GetDirectoryName(new Uri(typeof(SQLPlannerBridgeTests).Assembly.CodeBase).LocalPath).Replace('/', '\\') + "\\";

    // A source database on the ODBC data host, and the extractor application's "running" marks.
    static string Source()
    {
        string file = Path.Combine(Path.GetTempPath(), "src_" + Guid.NewGuid().ToString("N") + ".db");
        using (var c = new OdbcConnection("Driver=SQLite3;Database=" + file))
        {
            c.Open();
            foreach (string sql in new[] {
                "CREATE TABLE Emp (EmpId INTEGER, Name TEXT, DeptId INTEGER, Salary DOUBLE)", "CREATE TABLE Dept (DeptId INTEGER, DeptName TEXT)",
                "INSERT INTO Emp VALUES (1,'Ann',10,100.0)", "INSERT INTO Emp VALUES (2,'Bob',10,200.0)", "INSERT INTO Emp VALUES (3,'Cid',20,50.0)",
                "INSERT INTO Dept VALUES (10,'Sales')", "INSERT INTO Dept VALUES (20,'Ops')" })
                new OdbcCommand(sql, c).ExecuteNonQuery();
        }
        string data = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + @"\Sage_Insight\";
        Directory.CreateDirectory(data + @"ReturnData\");
        Directory.CreateDirectory(data + @"SourceData\");
        File.WriteAllText(data + @"ReturnData\VPLIBX.PAY", ""); File.WriteAllText(data + @"ReturnData\VPLIBX.vix", "");
        return "Driver=SQLite3;Database=" + file;
    }

    [Fact]
    public void ExecuteVIP_JoinWithGrouping_ReturnsTheGroupsRows()
    {
        dynamic planner = ((dynamic)Interaction.CreateObject("SI.NET45.COM.Bridge")).SQLPlanner(Here);
        dynamic rs = planner.ExecuteVIP(Source(), "SELECT Dept.DeptName, SUM(Emp.Salary) AS Total FROM Emp INNER JOIN Dept ON Emp.DeptId = Dept.DeptId GROUP BY Dept.DeptName ORDER BY Dept.DeptName",
            true, 9L, false, 113L, Here, false, "");
        var rows = new List<string>();
        for (rs.MoveFirst(); !rs.EOF; rs.MoveNext())
            rows.Add(rs.Fields[0].Value + "=" + rs.Fields[1].Value);
        Assert.Equal(new[] { "Ops=50", "Sales=300" }, rows);
    }
}

using System;
using System.Data.Odbc;
using System.IO;
using System.Reflection;
using Evdavia.NET.Metabase;
using Xunit;

public class SQLTests
{
    static OdbcConnection OpenRepository()
    {
        var cn = new OdbcConnection("Driver=SQLite3;Database=" + Path.GetTempFileName());
        cn.Open();
        foreach (var ddl in new[] {
            "CREATE TABLE request (id INTEGER, name TEXT, status INTEGER, UserName TEXT, ProcessServer TEXT, ErrDescription TEXT)",
            "INSERT INTO request VALUES (1, 'a', 0, 'O''Neil', 'S1', '')",
            "INSERT INTO request VALUES (2, 'b', 2, 'O''Neil', 'S1', '')",
            "INSERT INTO request VALUES (3, 'c', 2, 'Ann', 'S1', '')",
            "INSERT INTO request VALUES (4, 'd', 2, 'O''Neil', 'S2', '')",
            "CREATE TABLE connection_info (id INTEGER, name TEXT)",
            "INSERT INTO connection_info VALUES (1, 'Main')",
            "INSERT INTO connection_info VALUES (2, 'Bob''s')" })
            new OdbcCommand(ddl, cn).ExecuteNonQuery();
        return cn;
    }

    static string Ids(OdbcConnection cn, string sql)
    {
        string ids = "";
        using (var rd = new OdbcCommand(sql, cn).ExecuteReader())
            while (rd.Read()) ids += rd.GetValue(0) + ",";
        return ids;
    }

    [Fact]
    public void RequestQueries_SelectAndChangeRowsInTheRepository()
    {
        using (var cn = OpenRepository())
        {
            Assert.Equal("2,4,", Ids(cn, SQL.ReportRequest(-1, "id", "id", 2, "O'Neil", null)));
            Assert.Equal("4,", Ids(cn, SQL.ReportRequest(-1, "id", null, -1, null, "S2")));
            Assert.Equal("1,", Ids(cn, SQL.ReportRequestCount(3)));

            new OdbcCommand(SQL.TerminateRequest(3, 9, "it's gone"), cn).ExecuteNonQuery();
            new OdbcCommand(SQL.ChangeRequestStatus(1, 1), cn).ExecuteNonQuery();
            Assert.Equal("3,", Ids(cn, "SELECT id FROM request WHERE status = 9 AND ErrDescription = 'it''s gone'"));
            Assert.Equal("1,", Ids(cn, "SELECT id FROM request WHERE status = 1"));

            Assert.Equal("2,", Ids(cn, SQL.GetConnections("Bob's")));
            Assert.Equal("1,", Ids(cn, SQL.GetConnections(1)));
            Assert.Equal("1,2,", Ids(cn, SQL.GetConnections()));
        }
    }

    [Theory]
    [InlineData(3, 7, " WHERE  gd.group_id = 3 AND ((tenant_id = 7) OR ( tenant_id IS NULL))", true)]
    [InlineData(3, 0, " WHERE  gd.group_id = 3", false)]
    [InlineData(0, 0, null, false)]
    public void DetailedReportList_FiltersByFolderAndTenant(long folder, long tenant, string where, bool tenantJoin)
    {
        string sql = SQL.DetailedReportList(folder, tenant);
        Assert.Equal(tenantJoin, sql.Contains("LEFT JOIN vw_tenant_report_acc"));
        if (where == null) Assert.DoesNotContain("WHERE", sql);
        else Assert.Contains(where + Environment.NewLine, sql);
        Assert.EndsWith("ORDER BY rp.name, rp.id" + Environment.NewLine + ";" + Environment.NewLine, sql);
    }

    [Fact]
    public void ArchiveQueries_UseAccessTopAndDateLiterals()
    {
        Assert.Equal("insert into request_archive select TOP 5 * from request where status IN (1, 2) ORDER BY id",
            SQL.MoveTOPNRequestsToArchive(5, new[] { 1, 2 }));
        var date = new DateTime(2020, 3, 4, 5, 6, 7);
        Assert.Equal("delete from request WHERE StartTime < #04/Mar/2020 05:06:07#",
            SQL.DeleteRequestsOlderThan(date));
    }

    // The date literal names the month in English whatever the user's culture.
    [Fact]
    public void ArchiveQueries_WriteTheSameDateLiteralUnderAnotherCulture()
    {
        var culture = System.Threading.Thread.CurrentThread.CurrentCulture;
        System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("fr-FR");
        try
        {
            Assert.Equal("delete from request_archive WHERE StartTime < #04/Mar/2020 05:06:07#",
                SQL.DeleteArchivedRequestsOlderThan(new DateTime(2020, 3, 4, 5, 6, 7)));
        }
        finally { System.Threading.Thread.CurrentThread.CurrentCulture = culture; }
    }

    [Fact]
    public void Updates_AreReachedThroughTheUpdateSetInterfaceByName()
    {
        // The bridge loads the class by name and calls All through the interface found by name.
        object updates = Assembly.LoadFrom(typeof(SQL).Assembly.Location).CreateInstance("Evdavia.NET.Metabase.Updates");
        object all = updates.GetType().GetInterface("Evdavia.NET.Interfaces.Metabase.IMetabaseUpdateSet")
            .InvokeMember("All", BindingFlags.InvokeMethod, null, updates, null);
        Assert.Empty((System.Collections.ICollection)all);
    }
}

using System;
using System.Data;
using System.IO;
using System.Linq;
using FENVELIN.Tests;
using Xunit;

namespace Evdavia.NET.Metadata.Tests
{
    public class MetadataTests : IDisposable
    {
        readonly Repository repo = new Repository();
        readonly string dataFile = Path.Combine(Path.GetTempPath(), "data-" + Guid.NewGuid().ToString("N") + ".db");
        readonly FENVELIN.CData meta;

        public MetadataTests()
        {
            meta = new FENVELIN.CData(repo.ConnectionString);
            var data = new FENVELIN.CData("Driver=SQLite3;Database=" + dataFile);
            foreach (string sql in new[] {
                "create table orders (region varchar(10), customer varchar(50), amount float)",
                "insert into orders values ('North', 'Acme', 120)", "insert into orders values ('South', 'Acorn', 80)",
                "insert into orders values ('North', 'Bolt', 300)", "insert into orders values ('North', 'Acme', 60)" })
                data.ExecTransaction(sql);
            data.DisConnect();
            Exec("insert into connection_type (id, name, format, sql_standard_id) values (1, 'SQLite', 'Driver=SQLite3;Database=%CAT%', 0)",
                 "insert into connection_info (id, name, connection_type_id, catalog) values (1, 'Sales', 1, '" + dataFile + "')",
                 "insert into container (id, name, source, is_join, connection_info_id) values (1, 'orders', 'orders', 0, 1)",
                 "insert into expression (id, source, is_raw_field, adType, lookup_type) values (1, 'orders.region', 0, 200, 1), (2, 'orders.customer', 0, 200, 0), (3, 'orders.amount', 0, 5, 0), (4, 'SUM(C2:C9)', 2, 200, 0)",
                 "insert into report (id, name, consolidator) values (10, 'Sales by customer', 0), (20, 'All sales', 3)",
                 "insert into report_entity (report_id, report_entity_type_id, entity_id, sequence_id, name, operator_id, comparator, filt_type, aggregator, boolean_or_filter, pre_logic_breaker, suf_logic_breaker) values " +
                 "(10, 1, 1, 0, 'orders', 0, null, 0, 0, 0, 0, 0), (10, 2, 1, 1, 'Region', 0, null, 0, 0, 0, 0, 0), (10, 2, 2, 2, 'Customer', 0, null, 0, 0, 0, 0, 0), (10, 2, 4, 3, 'Total', 0, null, 0, 0, 0, 0, 0)," +
                 "(10, 3, 2, 4, 'Customer filter', 6, 'Ac', 0, 0, 0, 0, 0), (10, 4, 1, 5, 'Region', 1, 'North', 0, 0, 0, 0, 0), (10, 7, 3, 6, 'Big', 2, '50', 0, 3, 0, 0, 0)," +
                 "(20, 9, 10, 0, 'part', 0, '2', 0, 0, 0, 0, 0)",
                 "insert into groups (id, name) values (1, 'Sales')", "insert into group_detail (group_id, member_id, member_type) values (1, 10, 1), (1, 20, 1)");
        }

        void Exec(params string[] statements) { foreach (string sql in statements) meta.ExecTransaction(sql); }

        public void Dispose() { meta.DisConnect(); repo.Dispose(); try { File.Delete(dataFile); } catch { } }

        [Fact]
        public void ReportSqlIsBuiltFromItsMetadataAndRuns()
        {
            Report report = new Metadata(repo.ConnectionString, "").GetReport(10);
            Assert.Equal("SELECT \r\norders.region,\r\norders.customer,\r\n'=SUM(C2:C9)'\r\nFROM orders\r\nWHERE \r\n(orders.customer Like 'Ac%'\r\nAND orders.region = 'North'\r\n)\r\nGROUP BY\r\norders.region,\r\norders.customer,\r\n'=SUM(C2:C9)'\r\nHAVING \r\n(SUM(orders.amount) > 50\r\n)",
                report.SQLStatement.FullStatement);
            DataTable rows = new FENVELIN.CData(report.DataConnectionString).GetDataTable(report.SQLStatement.FullStatement);
            Assert.Equal("Acme", Assert.Single(rows.Rows.Cast<DataRow>())["customer"]);
        }

        [Fact]
        public void ParameterLooksUpItsValuesOnTheReportsData()
        {
            ReportParameter region = Assert.Single(new Metadata(repo.ConnectionString, "").GetReport(10).Parameters);
            Assert.Equal("North", region.Value);
            Assert.True(region.HasLookup);
            Assert.Equal("SELECT DISTINCT orders.region FROM orders ORDER BY orders.region", region.LookupSQL);
            Assert.Equal(new[] { "North", "South" }, region.GetLookupData().Rows.Cast<DataRow>().Select(r => (string)r[0]));
        }

        [Fact]
        public void UnionReportHasNoSqlButItsSubReportsDo()
        {
            Report union = new Metadata(repo.ConnectionString, "").GetReport(20);
            Assert.True(union.IsUnionReport);
            Assert.Null(union.SQLStatement);
            Assert.Equal("", union.DataConnectionString);
            Report part = Assert.Single(union.SubReports);
            Assert.Equal(2, part.OutputToSheetNumber);
            Assert.Equal("Sales by customer", part.Name);
        }

        [Fact]
        public void FoldersListTheirReports()
        {
            ReportFolder folder = new Metadata(repo.ConnectionString, "").GetReportFolders();
            Assert.Equal("Sales", folder.Name);
            Assert.Equal(new[] { "Sales by customer", "All sales" }, folder.Reports.Select(r => r.Name));
        }

        [Fact]
        public void EachFolderOfTheCursorListsItsOwnReports()
        {
            Exec("insert into groups (id, name) values (2, 'Totals')", "insert into group_detail (group_id, member_id, member_type) values (2, 20, 1)");
            ReportFolder folder = new Metadata(repo.ConnectionString, "").GetReportFolders();
            Assert.Equal(new[] { "Sales by customer", "All sales" }, folder.Reports.Select(r => r.Name));
            folder.MoveNext();
            Assert.Equal("Totals", folder.Name);
            Assert.Equal(new[] { "All sales" }, folder.Reports.Select(r => r.Name));
        }

        [Fact]
        public void GraphicalJoinAndTenantDatabaseShapeTheSql()
        {
            Exec("update container set is_join = 3, source = '1:<:>:orders:<:>:cust:<:>:customers:<:>:id:<:>:0:<:>:0:<:>:1' where id = 1",
                 "insert into tenant (id, code) values (5, 'T5')",
                 "insert into tenant_conn_cache (tenant_id, conn_type_id, db_catalog) values (5, 1, 'tenant5.db')");
            Report report = new Metadata(repo.ConnectionString, "T5").GetReport(10);
            Assert.Equal("FROM [orders]\r\nINNER JOIN [customers]\r\n  ON [orders].[cust] = [customers].[id]", report.SQLStatement.FROMClause);
            Assert.Equal("Driver=SQLite3;Database=tenant5.db", report.DataConnectionString);
        }

        [Fact]
        public void SecondJoinConditionOnTheSameTableIsDelimitedToo()
        {
            Exec("update container set is_join = 3, source = '1:<:>:orders:<:>:cust:<:>:customers:<:>:id:<:>:0:<:>:0:<:>:1' || char(13) || char(10) || '2:<:>:orders:<:>:region:<:>:customers:<:>:region:<:>:0:<:>:0:<:>:1' where id = 1");
            Assert.Equal("FROM [orders]\r\nINNER JOIN [customers]\r\n  ON [orders].[cust] = [customers].[id] AND [orders].[region] = [customers].[region]",
                new Metadata(repo.ConnectionString, "").GetReport(10).SQLStatement.FROMClause);
        }

        [Theory]
        [InlineData(5, "", "", "12.5", "12.5")]
        [InlineData(200, "", "", "O'Neil", "'O''Neil'")]
        [InlineData(133, "", "", "2024-03-01", "{d '2024-03-01'}")]
        [InlineData(135, "YYYY-MM-DD hh:mm:ss", "#", "2024-03-01 13:05:09", "#2024-03-01 13:05:09#")]
        public void ValuesArePreparedByTheirDataType(int adType, string dateFormat, string delimiter, string value, string expected)
        {
            Exec("update connection_info set date_format = '" + dateFormat + "', datetime_delimeter = '" + delimiter + "'");
            Assert.Equal(expected, new Metadata(repo.ConnectionString, "").GetReport(10).Connection.GetValueSQLStatementPrepared(value, adType));
        }

        [Fact]
        public void ColumnToColumnFilterNeedsAnExpressionId()
        {
            Exec("update report_entity set filt_type = 1, comparator = 'x' where report_entity_type_id = 3");
            Assert.Throws<FormatException>(() => new Metadata(repo.ConnectionString, "").GetReport(10).SQLStatement);
        }
    }
}

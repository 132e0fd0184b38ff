using System;
using System.Collections;
using Xunit;

namespace FENVELIN.Tests
{
    public class CDataTests
    {
        [Fact]
        public void CDataRunsStatementsAndReadsRowsThroughOdbc()
        {
            using (var repo = new Repository())
            {
                var data = new CData(repo.ConnectionString);
                Assert.Equal("ODBC", data.ProviderType);
                data.ExecTransaction("INSERT INTO tenant (code, name) VALUES ('A', 'Alpha')");
                data.ExecTransaction("INSERT INTO tenant (code, name) VALUES ('B', 'Beta')");
                ArrayList rows = data.GetDataArrayList("SELECT code, name FROM tenant ORDER BY code");
                Assert.Equal(new object[] { "B", "Beta" }, (object[])rows[1]);
                Assert.Equal(2, data.GetDataTable("SELECT * FROM tenant").Rows.Count);
                Assert.Null(data.ExecuteScalar("SELECT id FROM tenant WHERE code = 'C'"));
                Assert.True(data.TableExists("TENANT"));
                Assert.False(data.TableExists("tenants"));
                Assert.Contains("integrated_app_identifier", data.GetSchema_TableFields("tenant"));
                Assert.ThrowsAny<Exception>(() => data.ExecTransaction("INSERT INTO tenant (nosuch) VALUES (1)"));
                data.DisConnect();
                Assert.Equal("OLEDB", new CData("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=x.svd").ProviderType);
            }
        }
    }
}

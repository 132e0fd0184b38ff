using System;
using System.IO;
using System.Windows.Forms;
using FENVELIN.Tests;
using GarbeFen;
using IXTABEX;
using Xunit;

namespace GarbeFen.Tests
{
    public class TenantViewerTests
    {
        static Repository NewRepository()
        {
            var repo = new Repository();
            Exec(repo, "INSERT INTO tenant (id, code, name) VALUES (1, 'ACME', 'Acme Ltd'), (2, 'BETA', 'Beta Corp')");
            Exec(repo, "INSERT INTO connection_type (id, name) VALUES (5, 'SQL Server'), (19, 'Pervasive')");
            Exec(repo, "INSERT INTO tenant_conn_cache (tenant_id, conn_type_id, db_server, db_catalog, db_uid, db_pswd) VALUES (1, 5, 'SRV1', 'AcmeDB', 'sa', ''), (2, 19, 'PSQL', 'BetaDB', 'admin', '')");
            return repo;
        }

        static void Exec(Repository repo, string sql)
        {
            using (var cn = new System.Data.Odbc.OdbcConnection(repo.ConnectionString))
            {
                cn.Open();
                using (var cmd = new System.Data.Odbc.OdbcCommand(sql, cn)) cmd.ExecuteNonQuery();
            }
        }

        static UcDataGrid Grid(fmTenantViewer form) => (UcDataGrid)form.gbGrid.Controls[0];

        [Fact]
        public void AddChangeAndDeleteTenantConnections_StoresThePasswordEncrypted()
        {
            using (var repo = NewRepository())
            {
                modTenantViewer.gStrRepositoryPath = repo.ConnectionString;
                using (var form = new fmTenantViewer())
                {
                    form.Show();
                    var grid = Grid(form);
                    Assert.Equal(2, grid.RowCount);
                    Assert.Equal("Acme Ltd", grid.GetCellValue(0, 0));
                    Assert.Equal("Pervasive", grid.GetCellValue(1, 1));

                    grid.SetCellValue(0, 2, "SRV9");
                    grid.SetCellValue(0, 5, "secret");
                    grid.AddRow();
                    grid.SetCellValue(2, 2, "SRV3");
                    grid.SetCellValue(2, 3, "NewDB");
                    grid.SetCellValue(2, 4, "reader");
                    grid.SetCellValue(2, 5, "pw");
                    form.btnSave.PerformClick();

                    Assert.Equal(3L, Convert.ToInt64(repo.Scalar("SELECT COUNT(*) FROM tenant_conn_cache")));
                    Assert.Equal("SRV9", repo.Scalar("SELECT db_server FROM tenant_conn_cache WHERE tenant_id = 1"));
                    string stored = (string)repo.Scalar("SELECT db_pswd FROM tenant_conn_cache WHERE tenant_id = 1");
                    Assert.NotEqual("secret", stored);
                    Assert.Equal("secret", modDBPasswords.Decrypt(stored));
                    Assert.Equal("******", grid.GetCellValue(0, 5));
                    Assert.Equal("pw", modDBPasswords.Decrypt((string)repo.Scalar("SELECT db_pswd FROM tenant_conn_cache WHERE db_server = 'SRV3'")));

                    grid.DeleteRecord(0);
                    Assert.Equal(0L, Convert.ToInt64(repo.Scalar("SELECT COUNT(*) FROM tenant_conn_cache WHERE tenant_id = 1")));
                    Assert.Equal(2L, Convert.ToInt64(repo.Scalar("SELECT COUNT(*) FROM tenant_conn_cache")));
                }
            }
        }

        // The launcher passes the repository as a plain file.
        [Fact]
        public void ARepositoryFileFillsTheGrid()
        {
            using (var repo = NewRepository())
            {
                modTenantViewer.gStrRepositoryPath = repo.File;
                using (var form = new fmTenantViewer())
                {
                    form.Show();
                    Assert.Equal(2, Grid(form).RowCount);
                    Assert.Equal("Acme Ltd", Grid(form).GetCellValue(0, 0));
                }
            }
        }

        [Fact]
        public void WithoutAPath_TheRepositoryRegisteredWithTheCoreIsOpened()
        {
            string config = Path.Combine(Path.GetTempPath(), "cfg-" + Guid.NewGuid().ToString("N"));
            string old = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME");
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", config);
            try
            {
                using (var repo = NewRepository())
                {
                    var manager = new VALNEREX.BICore().Product(2).RepositoryManager;
                    var entry = manager.GetNewRepository();
                    entry.Connection.Catalog = repo.ConnectionString;
                    manager.AddRepository(entry);
                    manager.Save();

                    modTenantViewer.gStrRepositoryPath = "";
                    using (var form = new fmTenantViewer())
                    {
                        form.Show();
                        Assert.Equal(repo.ConnectionString, form.SVDPath);
                        Assert.Equal(2, Grid(form).RowCount);
                    }
                }
            }
            finally
            {
                Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", old);
                if (Directory.Exists(config)) Directory.Delete(config, true);
            }
        }

        [Theory]
        [InlineData("secret", "******")]
        [InlineData("", "")]
        public void PasswordIsKeptEncryptedAndShownMasked(string typed, string shown)
        {
            var entry = new cTenantConnCache("Driver=SQLite3;Database=unused.db");
            entry.DBPswdNoAccess = typed;
            Assert.Equal(shown, entry.DBPswdNoAccess);
            Assert.Equal(typed, modDBPasswords.Decrypt(entry.DBPswd));
            if (typed != "") Assert.NotEqual(typed, entry.DBPswd);
        }
    }
}

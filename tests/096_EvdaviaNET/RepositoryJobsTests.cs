using System;
using System.Data.Odbc;
using System.IO;
using Xunit;

namespace Evdavia.NET.Tests
{
    public partial class RepositoryTests
    {
        static void Exec(string sql)
        {
            using (var cn = new OdbcConnection("Driver=SQLite3;Database=" + Path.Combine(SampleRepository.Folder, "evdavia.svd")))
            {
                cn.Open();
                using (var cmd = new OdbcCommand(sql, cn)) cmd.ExecuteNonQuery();
            }
        }

        static long Count(string sql)
        {
            using (var cn = new OdbcConnection("Driver=SQLite3;Database=" + Path.Combine(SampleRepository.Folder, "evdavia.svd")))
            {
                cn.Open();
                using (var cmd = new OdbcCommand(sql, cn)) return Convert.ToInt64(cmd.ExecuteScalar());
            }
        }

        // Deleting a report takes its tenant access rows with it; other reports keep theirs.
        [Fact]
        public void DeleteReportRemovesItsTenantAccessRows()
        {
            Exec("INSERT INTO tenant_access (id, tenant_id, object_id, object_type_id) VALUES (2, 2, 10, 6)");
            Open().DeleteReport(13, false, false);
            Assert.Equal(0, Count("SELECT COUNT(*) FROM report WHERE id = 13"));
            Assert.Equal(0, Count("SELECT COUNT(*) FROM tenant_access WHERE object_id = 13"));
            Assert.Equal(1, Count("SELECT COUNT(*) FROM tenant_access WHERE object_id = 10"));
        }

        // A user is looked up under the code of the tenant they belong to (HQ), not its name.
        [Fact]
        public void CheckUserExistsFindsTheUserUnderTheTenantCode()
        {
            Exec("INSERT INTO accesor (id, name, pswd, type_id) VALUES (1, 'carol', 'secret', 1)");
            Exec("INSERT INTO tenant_accesors (id, tenant_id, accesor_id) VALUES (1, 1, 1)");
            string message = "";
            Assert.True(Open().CheckUserExists("HQ", "carol", "secret", ref message));
            Assert.False(Open().CheckUserExists("HQ", "carol", "wrong", ref message));
            Assert.Equal("Password Incorrect", message);
        }

        // Within their limits the request and archive tables are counted and left alone; moving
        // rows into the archive stops at the Jet SQL (TOP, #date#) that SQLite rejects.
        [Fact]
        public void ArchiveLimitsCountTheirTablesAndMovingRowsStopsAtJetSql()
        {
            Exec("INSERT INTO request_archive (id, name, status) VALUES (5, 'Last year', 1)");
            Repository repo = Open();
            repo.ApplyRequestArchiveTableLimit(1);
            repo.ApplyRequestTableLimit(2);
            Assert.Contains("syntax error", Assert.Throws<OdbcException>(() => repo.ApplyRequestTableLimit(1)).Message);
            Assert.Contains("near \"#", Assert.Throws<OdbcException>(() => repo.ArchiveRequestsOlderThan(30)).Message);
        }

        // A backup of a repository folder (the metadata and its templates) restores into another.
        [Fact]
        public void ABackupRestoresTheRepositoryAndItsTemplates()
        {
            string root = Path.Combine(Path.GetTempPath(), "backup-" + Guid.NewGuid().ToString("N")).Replace('/', '\\') + "\\";
            string repository = root + "repository\\", restored = root + "restored\\";
            Directory.CreateDirectory(repository + "Templates");
            Directory.CreateDirectory(restored);
            File.Copy(Path.Combine(SampleRepository.Folder, "evdavia.svd"), repository + "evdavia.svd");
            File.WriteAllText(repository + "Templates\\Balance.xlt", "balance template");
            try
            {
                new Application().BackupRepository(repository, root + "repository.cab");
                new Application().RestoreRepository(root + "repository.cab", restored);
                Assert.Equal(File.ReadAllBytes(repository + "evdavia.svd"), File.ReadAllBytes(restored + "evdavia.svd"));
                Assert.Equal("balance template", File.ReadAllText(restored + "Templates\\Balance.xlt"));
            }
            finally { Directory.Delete(root, true); }
        }

        // A restore from a backup file that is not there leaves the repository as it was.
        [Fact]
        public void ARestoreFromAMissingBackupKeepsTheRepository()
        {
            string repository = Path.Combine(Path.GetTempPath(), "restore-" + Guid.NewGuid().ToString("N")).Replace('/', '\\') + "\\";
            Directory.CreateDirectory(repository);
            File.WriteAllText(repository + "evdavia.svd", "metadata");
            try
            {
                Assert.Throws<Exception>(() => new Application().RestoreRepository(repository + "gone.cab", repository));
                Assert.Equal("metadata", File.ReadAllText(repository + "evdavia.svd"));
            }
            finally { Directory.Delete(repository, true); }
        }

        // A restore into a folder named without a closing backslash reports its success.
        [Fact]
        public void ARestoreIntoAFolderWithoutAClosingBackslashSucceeds()
        {
            string repository = Path.Combine(Path.GetTempPath(), "restore-" + Guid.NewGuid().ToString("N")).Replace('/', '\\');
            Directory.CreateDirectory(repository + "\\Templates");
            File.Copy(Path.Combine(SampleRepository.Folder, "evdavia.svd"), repository + "\\evdavia.svd");
            try
            {
                new Application().BackupRepository(repository, repository + ".cab");
                new Application().RestoreRepository(repository + ".cab", repository);
            }
            finally { Directory.Delete(repository, true); File.Delete(repository + ".cab"); }
        }
    }
}

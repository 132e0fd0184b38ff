using System;
using System.IO;
using Evdavia.NET.Integration.SDK;
using FENVELIN.Tests;
using Xunit;

namespace Evdavia.NET.Integration.SDK.Tests
{
    // The partner integrator named by LOAD.INI sits beside these tests and keeps its repository
    // (evdavia.svd) in the same folder; the tests of this class share that file and run in turn.
    [Collection("repository")]
    public class IntegratorTests : IDisposable
    {
        static readonly string Folder = AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/');
        readonly Repository repo = new Repository();

        public IntegratorTests()
        {
            File.Copy(repo.File, Path.Combine(Folder, "evdavia.svd"), true);
        }

        public void Dispose() => repo.Dispose();

        static Integrator Loaded()
        {
            var integrator = new Integrator();
            integrator.LoadLicenseIntegrationLibrary();
            return integrator;
        }

        static object Scalar(string sql) => new FENVELIN.CData("Driver=SQLite3;Database=" + Path.Combine(Folder, "evdavia.svd")).ExecuteScalar(sql);

        [Fact]
        public void PartnerIntegratorFromLoadIniGrantsNoLicence()
        {
            Integrator integrator = Loaded();
            Assert.Equal("MyAccountSystem.BIIntegrator", integrator.Specifics.GetType().FullName);
            Assert.Equal(Folder, integrator.CorePath.TrimEnd('\\', '/'));
            Assert.Equal(0, integrator.ReportManagerLicenses());
            Assert.Equal(0, integrator.ViewerLicenses());
            Assert.Equal(0, integrator.TrialMechanismDays());
            Assert.False(integrator.AdminToolLicense());
            Assert.False(integrator.OLAPLicense());
            Assert.False(integrator.ETLLicensed());
            Assert.True(integrator.MetaDataExists);
            Assert.Contains("No integration key", Assert.Throws<Exception>(() => integrator.Validate()).Message);
            Assert.Equal(-1L, integrator.TrialDaysRemaining());
        }

        [Theory]
        [InlineData(null, "The file {0}\\LOAD.INI is missing")]
        [InlineData("[Main]\nLoaderClass=MyAccountSystem.BIIntegrator", "The Loader setting  has not been set")]
        [InlineData("[Main]\nLoader=MyAccountSystem.dll", "The LoaderClass setting  has not been set")]
        [InlineData("[Main]\nLoader=Missing.dll\nLoaderClass=X.Y", "The Integration Loader DLL file {0}\\Missing.dll is missing")]
        public void LoadIniMistakesAreReported(string ini, string message)
        {
            string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            if (ini != null) File.WriteAllText(Path.Combine(dir, "LOAD.INI"), ini);
            var ex = Assert.Throws<Exception>(() => new Integrator().LoadLicenseIntegrationLibrary(dir));
            Assert.StartsWith(string.Format(message, dir), ex.Message);
            Directory.Delete(dir, true);
        }

        [Fact]
        public void SyncUsersCreatesMissingUsersWithTheirRoles()
        {
            Integrator integrator = Loaded();
            Assert.True(integrator.SyncUsers(new[] { "ann", "bob" }, new[] { "bob" }, "", "T1"));
            Assert.True(integrator.SyncUsers(new[] { "ann", "cy" }, null, "", "T1"));
            Assert.Equal("Users - ann,Administrators - bob,Users - cy", Scalar("select group_concat(name) from (select name from role_assign order by accesor_id)"));
            Assert.Equal(3L, Convert.ToInt64(Scalar("select count(*) from accesor")));
        }

        [Fact]
        public void LaunchCommandCarriesUserTenantAndSessionVariables()
        {
            File.WriteAllText(Path.Combine(Folder, "BICore.exe"), "");
            Integrator integrator = Loaded();
            integrator.SystemUser.User = "ann";
            integrator.TenantCode = "T-1";
            integrator.DatabaseConnectionDetails.Server = "srv";
            integrator.DatabaseConnectionDetails.Catalog = "books";
            integrator.AddSessionVariable("YEAR", "2024", true);
            integrator.Launcher.AddRowMask("GL.ACCOUNT", "CONTAINS 23");
            integrator.Launcher.AddRowMask("GL.DEPT", "= 4");

            string[] command = integrator.Launcher.LaunchCommand("RMNG").Split(new[] { "<D3L!M!T3R>" }, StringSplitOptions.None);

            Assert.Equal(Path.Combine(Folder, "BICore.exe"), command[0].Replace('\\', '/').Replace("//", "/"));
            Assert.Equal(" RMNG -Iann -9{ROWMASK:GL.ACCOUNT}{CONTAINS 23}~~{ROWMASK:GL.DEPT}{= 4}" +
                " -J{TENANT_CODE=T[__]1}{DBTYPE=4}{_privatePSWDAUTOGET=1}{_privateDBSERVER=srv}{_privateDBCATALOG=books}{_privateDBUSER=}{_privateDBPASSWORD=}{_publicLANGCODE=en}{_publicYEAR=2024}", command[1]);
        }

        [Fact]
        public void LaunchRulesStopABadLaunch()
        {
            File.WriteAllText(Path.Combine(Folder, "BICore.exe"), "");
            Integrator integrator = Loaded();
            Assert.Contains("[Integrator.SystemUser.User] must be set", Assert.Throws<Exception>(() => integrator.Launcher.LaunchReport(5)).Message);
            integrator.SystemUser.User = "ann";
            integrator.UserLevel = 3;
            Assert.Contains("User Level Security is not to be supported", Assert.Throws<Exception>(() => integrator.Launcher.LaunchReport(5)).Message);
            Assert.Contains("is not in in the Row Filter", Assert.Throws<Exception>(() => integrator.Launcher.AddRowMask("ACCOUNT", "= 1")).Message);
            Assert.Equal("Request Server is not licensed", Assert.Throws<Exception>(() => integrator.Launcher.LaunchReportRequest(1)).Message);
            // A database password goes to the core only through the encrypter, whose usage PIN the SDK does not hold.
            integrator.UserLevel = -1;
            integrator.DatabaseConnectionDetails.Password = "secret";
            Assert.Equal("Invalid Encryption call attempt.", Assert.Throws<Exception>(() => integrator.Launcher.LaunchCommand("RMNG")).Message);
        }

        [Fact]
        public void SecurityManagerAndTenantViewerAreLookedForBesideTheCore()
        {
            Integrator integrator = Loaded();
            Assert.Equal(Folder + "/SM/EldaTra.exe cannot be found. Please make sure it is installed.", Assert.Throws<Exception>(() => integrator.Launcher.LaunchSecurityManager()).Message);
            Assert.Equal(Folder + "/TV/GarbeFen.exe cannot be found. Please make sure it is installed.", Assert.Throws<Exception>(() => integrator.Launcher.LaunchTenantViewer()).Message);
        }

        // The integrator the program's folder holds starts the core from that folder: the core gets
        // as far as its own start, where it refuses the partner that gives no integration key.
        [Fact]
        public void ALaunchedCoreReachesItsOwnStart()
        {
            string root = Folder;
            while (!File.Exists(Path.Combine(root, "Enterprise.sln"))) root = Path.GetDirectoryName(root);
            string log = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "BICoreUnattended.Log");
            int start = File.Exists(log) ? File.ReadAllText(log).Length : 0;
            var integrator = new Integrator();
            integrator.LoadLicenseIntegrationLibrary(Path.Combine(root, "out"));
            integrator.SystemUser.User = "ann";

            using (var core = System.Diagnostics.Process.GetProcessById(integrator.Launcher.LaunchReportUnattended(1)))
                Assert.True(core.WaitForExit(60000));
            Assert.Contains("No integration key was returned", File.ReadAllText(log).Substring(start));
        }

        [Fact]
        public void IntegratedConnectionStringFillsTheTemplateOfTheConnectionType()
        {
            Integrator integrator = Loaded();
            var svd = new FENVELIN.CData(integrator.Launcher.RepositoryConnectionString);
            svd.ExecTransaction("update connection_type set format = 'Driver=SQLite3;Database=%CAT%;Uid=%UID%' where id = 4");
            integrator.DatabaseConnectionDetails.Catalog = repo.File;
            integrator.DatabaseConnectionDetails.UserName = "sa";
            Assert.Equal("Driver=SQLite3;Database=" + repo.File + ";Uid=sa", integrator.Launcher.IntegratedDatabaseConnectionString);
            string error = null;
            Assert.True(integrator.Launcher.TestIntegratedDatabaseConnect(ref error));
            Assert.False(integrator.IsSecurityOn);
        }
    }
}

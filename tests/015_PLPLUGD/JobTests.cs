using FENVELIN.Tests;
using System;
using System.IO;
using Xunit;

namespace PLPLUGD.Tests
{
    // The library keeps the first connection it is given, so all tests share one metabase.
    public static class Metabase
    {
        public static readonly Repository Repo = Setup();

        static Repository Setup()
        {
            var repo = new Repository();
            repo.Scalar("INSERT INTO accesor (id, name, pswd, type_id, barred) VALUES (7, 'anne', 'secret', 1, 0)");
            repo.Scalar("INSERT INTO accesor (id, name, pswd, type_id, barred) VALUES (8, 'bob', 'pw', 1, 0)");
            repo.Scalar("INSERT INTO role (id, name) VALUES (1, 'Administrators')");
            repo.Scalar("INSERT INTO role_assign (id, role_id, accesor_id) VALUES (1, 1, 7)");
            repo.Scalar("INSERT OR REPLACE INTO master (id, def_login_mode) VALUES (1, 0)");
            ((PLLIB.ISnapDetails)new PLSecMaster()).ConnectionString = repo.ConnectionString;
            return repo;
        }
    }

    public class JobTests
    {
        readonly Repository repo = Metabase.Repo;

        [Fact]
        public void LoginWithRightPasswordGivesTheLoginIdAndWrongGivesNone()
        {
            var login = new cLogin();
            Assert.Equal(7, login.EvdaviaLogin("WS1", "", true, "anne", "secret"));
            Assert.Equal(0, login.EvdaviaLogin("WS1", "", true, "anne", "wrong"));
        }

        [Fact]
        public void LoginWithoutRoleMembershipIsRefused()
        {
            var ex = Assert.ThrowsAny<Exception>(() => new cLogin().EvdaviaLogin("WS1", "", true, "bob", "pw"));
            Assert.Contains("role", ex.Message, StringComparison.OrdinalIgnoreCase);
        }

        [Fact]
        public void SecurityManagerRefusesToStartWithoutASecurityLicence()
        {
            // The fresh metabase has no company row, so no security licence count.
            var ex = Assert.ThrowsAny<Exception>(() => ((PLLIB.ISnapOkToGo)new PLSecMaster()).Check());
            Assert.Contains("not licensed to allow use of the Security Manager", ex.Message);
        }

        [Fact]
        public void DataConnectsOnceTheDatabaseCanBeReachedAfterAFailedTry()
        {
            string folder = Path.Combine(Path.GetTempPath(), "repo-" + Guid.NewGuid().ToString("N"));
            var data = new CData { ConnectionString = "Driver=SQLite3;Database=" + Path.Combine(folder, "evdavia.svd") };
            try
            {
                Assert.ThrowsAny<Exception>(() => data.GetDataValue("SELECT 1"));
                Directory.CreateDirectory(folder);
                Assert.Equal(7L, Convert.ToInt64(data.GetDataValue("SELECT 7")));
            }
            finally
            {
                data.DisConnect();
                if (Directory.Exists(folder)) Directory.Delete(folder, true);
            }
        }

        [Fact]
        public void SystemVariableIsReadFromTheIniFile()
        {
            string ini = Path.Combine(Path.GetTempPath(), "sysvars-" + Guid.NewGuid().ToString("N") + ".ini");
            File.WriteAllText(ini, "[GlobalSysVars]\nActive=@REGION@,@BRANCH@\n@REGION@=North's\n@BRANCH@=12\n");
            try
            {
                var vars = new CSystemVariable { SysVarINIFile = ini };
                int type = 0;
                Assert.Equal("North's", vars.value("@REGION@", ref type));
                Assert.Equal(2, type);
                Assert.Equal("North''s / 12", vars.ValueForSQL("@REGION@ / @BRANCH@", ref type));
                Assert.Equal(DateTime.Now.Year.ToString(), vars.value("@YEAR@", ref type));
                Assert.Equal(1, type);
            }
            finally { File.Delete(ini); }
        }
    }
}

using System;
using System.Linq;
using BICore;
using Xunit;

// Logons as the core's start makes them (SecurityChecks for the launch mode), against the
// repository's master, accesor, role_assign, licence and tenant tables.
public class LoginTests
{
    // The session values Main sets before it checks security, and a repository with security on:
    // anna (password "secret") and bob (barred) in a role that may run the ETL manager, dora in one
    // that may not, carl in none.
    internal static CSession Session(FENVELIN.Tests.Repository repo)
    {
        var s = modMain.GSesh;
        foreach (var (name, value) in new (string, object)[] { ("@TENANT_ID@", ""), ("@TENANT_CODE@", ""), ("@PSWDAUTOGET@", 0), ("LOGIN_SEED_EXPIRY", 500),
            ("@LANGCODE@", "en"), ("AllowObjectTenanting", false), ("@LOGON_USER@", ""), ("@LOGON_PASSWORD@", ""), ("IsSecurityOn", false) })
            s.set_Item(name, value);
        repo.Scalar("INSERT OR REPLACE INTO master (id, security_on, pswd) VALUES (1, 1, 'mpw')");
        repo.Scalar("INSERT INTO role (id, name, extra_2, extra_3) VALUES (1, 'Administrators', 1, 1), (2, 'Users', 0, 0)");
        repo.Scalar("INSERT INTO accesor (id, name, pswd, type_id, barred) VALUES (5, 'anna', 'secret', 1, 0), (6, 'bob', 'pw', 1, 1), (7, 'carl', 'pw', 1, 0), (8, 'dora', 'pw', 1, 0)");
        repo.Scalar("INSERT INTO role_assign (name, role_id, accesor_id) VALUES ('Administrators', 1, 5), ('Administrators', 1, 6), ('Users', 2, 8)");
        return s;
    }

    // The security model is the integration's choice: user levels or advanced (role) security.
    [Theory]
    [InlineData(false, (int)CXLentReport.eSecurityModel.eAdvancedSecurity)]
    [InlineData(true, (int)CXLentReport.eSecurityModel.eUserLevelSecurity)]
    public void UserSignsOnWithPassword(bool userLevels, int model)
    {
        using (var repo = CoreStart.Start())
        {
            var s = Session(repo);
            modMain.GIntegrator.FeatureSupport.UseUserLevelSecurityMode = userLevels;
            modMain.SetCommandLineGlobals("ETL -Ianna -Ysecret");
            modSecure.SecurityChecks(modIxsaNixAdmin.eRunMode.eETL, -1, true);

            Assert.Equal(true, s.get_Item("IsSecurityOn"));
            Assert.Equal(5, s.get_Item("LoginID"));
            Assert.Contains("anna", (string)s.get_Item("LoginDetails"));
            Assert.Equal(model, Convert.ToInt32(s.get_Item("@SECURITY_MODEL_ID@")));
        }
    }

    // Wrong password, barred user, unknown user: refused; a user in no role is refused as such;
    // a role without the ETL right is denied the ETL manager.
    [Theory]
    [InlineData("anna", "wrong", "Logon Failed for user [anna]")]
    [InlineData("bob", "pw", "Logon Failed for user [bob]")]
    [InlineData("zed", "pw", "Logon Failed for user [zed]")]
    [InlineData("carl", "pw", "not been assigned to a Role")]
    [InlineData("dora", "pw", "permission to access the ETL Manager")]
    public void LogonIsRefused(string user, string password, string message)
    {
        using (var repo = CoreStart.Start())
        {
            var s = Session(repo);
            s.set_Item("@LOGON_USER@", user);
            s.set_Item("@LOGON_PASSWORD@", password);
            var e = Assert.ThrowsAny<Exception>(() => modSecure.SecurityChecks(modIxsaNixAdmin.eRunMode.eETL, -1, true));
            Assert.Contains(message, e.Message, StringComparison.OrdinalIgnoreCase);
        }
    }

    // With security off in the master row no one is asked to log on.
    [Fact]
    public void SecurityOffNeedsNoLogon()
    {
        using (var repo = CoreStart.Start())
        {
            var s = Session(repo);
            repo.Scalar("UPDATE master SET security_on = 0");
            modSecure.SecurityChecks(modIxsaNixAdmin.eRunMode.eAdmin, -1, true);
            Assert.Equal(false, s.get_Item("IsSecurityOn"));
            Assert.Equal("", s.get_Item("LoginID"));
        }
    }

    // A workstation whose licence row names the integrated login mode logs on as its OS user.
    [Fact]
    public void IntegratedLogonTakesTheOsUser()
    {
        using (var repo = CoreStart.Start())
        {
            var s = Session(repo);
            repo.Scalar("INSERT INTO accesor (id, name, pswd, type_id, barred) VALUES (9, '" + Environment.UserName + "', '', 2, 0)");
            repo.Scalar("INSERT INTO role_assign (name, role_id, accesor_id) VALUES ('Administrators', 1, 9)");
            repo.Scalar("INSERT INTO licence (name, login_mode) VALUES ('" + modSysAPIs.GetWorkstationName() + "', 2)");
            modSecure.SecurityChecks(modIxsaNixAdmin.eRunMode.eOLAP, -1, true);
            Assert.Equal(9, s.get_Item("LoginID"));
            Assert.Equal(Environment.UserName, s.get_Item("@LOGON_USER@"));
        }
    }

    // The standalone launcher starts a module with the user and {PSWDAUTOGET=1}: the password is
    // taken from the user's login, unattended.
    [Fact]
    public void LaunchedModuleGetsThePasswordFromTheLogin()
    {
        using (var repo = CoreStart.Start())
        {
            var s = Session(repo);
            modMain.SetCommandLineGlobals("ETL -Ianna -J{REPOSCODE=BX55AS}{DBTYPE=5}{PSWDAUTOGET=1}{DBSERVER=}");
            modSecure.SecurityChecks(modIxsaNixAdmin.eRunMode.eETL, -1, true);
            Assert.Equal("secret", s.get_Item("@LOGON_PASSWORD@"));
            Assert.Equal(5, s.get_Item("LoginID"));
        }
    }

    // A tenant named on the command line is made with its default roles; only its own logins sign on.
    [Fact]
    public void TenantLogonTakesOnlyTheTenantsUsers()
    {
        using (var repo = CoreStart.Start())
        {
            var s = Session(repo);
            modMain.GIntegrator.FeatureSupport.Tenanting = true;
            try
            {
                modMain.SetCommandLineGlobals("ETL -Idora -Ypw -J{TENANT_CODE=ACME}{DBTYPE=5}");
                Assert.Equal(1, modObjectTenant.GetTenantID());
                Assert.Equal("1:ACME", repo.Scalar("SELECT group_concat(id || ':' || code) FROM tenant"));
                Assert.Equal("Administrators,Users", repo.Scalar("SELECT group_concat(name) FROM tenant_roles INNER JOIN role ON role.id = role_id WHERE tenant_id = 1"));

                repo.Scalar("INSERT INTO tenant_accesors (tenant_id, accesor_id) VALUES (1, 5)");
                var e = Assert.ThrowsAny<Exception>(() => modSecure.SecurityChecks(modIxsaNixAdmin.eRunMode.eETL, -1, true));
                Assert.Contains("[dora]", e.Message);
                modMain.SetCommandLineGlobals("ETL -Ianna -Ysecret");
                modSecure.SecurityChecks(modIxsaNixAdmin.eRunMode.eETL, -1, true);
                Assert.Equal(5, s.get_Item("LoginID"));
            }
            finally
            {
                typeof(modObjectTenant).GetField("mobjTenant", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static).SetValue(null, null);
            }
        }
    }

    // A report started from the explorer leaves a login seed for the process it starts.
    [Fact]
    public void ReportLaunchLeavesALoginSeed()
    {
        using (var repo = CoreStart.Start())
        {
            var s = Session(repo);
            s.set_Item("IsSecurityOn", true);
            s.set_Item("LoginID", 5);
            modSecure.CreateShellLoginSeed("WS1", 4242, 3);
            Assert.Equal("5|3|4242|WS1", repo.Scalar("SELECT accesor_id || '|' || run_obj_id || '|' || parent_proc_id || '|' || ws_name FROM lseed"));
        }
    }
}

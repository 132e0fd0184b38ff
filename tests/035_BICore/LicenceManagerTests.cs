using System;
using System.Linq;
using System.Windows.Forms;
using BICore;
using Xunit;

// The licence manager (LICMAN mode) and the licence checks at launch, behind the integration's
// licence check: the counts are the ones a loaded integration reports, with no integration key.
public class LicenceManagerTests
{
    static CSession Licensed(FENVELIN.Tests.Repository repo, int reportManagerLicences)
    {
        var s = LoginTests.Session(repo);
        s.set_Item("SQLSVD", 0);
        s.set_Item("SQLCESVD", 0);
        s.set_Item("RaltazaFreeLicenseMode", false);
        modMain.GIntegrator.Licensing.IntegrationKey = "";
        modMain.GIntegrator.Licensing.ReportManagerLicenses = reportManagerLicences;
        repo.Scalar("INSERT INTO tenant_accesors (tenant_id, accesor_id) VALUES (1, 5), (1, 7), (1, 8)");
        return s;
    }

    static string Licences(FENVELIN.Tests.Repository repo) =>
        repo.Scalar("SELECT group_concat(name || ':' || lic_type || ':' || ifnull(name2, '-'), ' ') FROM (SELECT * FROM licence ORDER BY id)") as string ?? "";

    [Fact]
    public void ManagerShowsTheAssignedLicences()
    {
        using (var repo = CoreStart.Start())
        {
            Licensed(repo, 2);
            repo.Scalar("INSERT INTO licence (name, lic_type, name2) VALUES ('anna', 4, 'WS1'), ('dora', 4, NULL)");
            var f = new frmRaltazaLicenceManager();
            f.InitialiseScreen();

            var rows = f.lvwLicences.Items.Cast<ListViewItem>().Select(i => i.Text + "|" + i.SubItems[1].Text + "|" + i.SubItems[2].Text);
            Assert.Equal(new[] { "anna|Report Manager|WS1", "dora|Report Manager|" }, rows);
            Assert.Equal("2", f.txtRMNGLics.Text);
            Assert.Equal(modCommonResources.MsgHeadNO(), f.txtIsAdminLicensed.Text);
        }
    }

    // A licence is given only to a user of a tenant who has none, and only while a seat is free.
    [Fact]
    public void LicenceIsStoredWhileASeatIsFree()
    {
        using (var repo = CoreStart.Start())
        {
            Licensed(repo, 1);
            repo.Scalar("INSERT INTO licence (name, lic_type) VALUES ('anna', 1)");
            var lic = new CAllaRixBILicence();
            Assert.Equal(new object[,] { { "carl", "dora" } }, lic.GetLicensableUsers());

            lic.SetUserLicence("carl", modSecure.eLicenseType.eRMNGLicense, true);
            var e = Assert.ThrowsAny<Exception>(() => lic.SetUserLicence("dora", modSecure.eLicenseType.eRMNGLicense, true));
            Assert.Contains("none are available", e.Message);
            Assert.Equal("anna:1:- carl:4:-", Licences(repo));

            lic.DeleteUserLicence("carl", "", false);
            Assert.Equal("anna:1:-", Licences(repo));
        }
    }

    // With no licences from the integration, opening the manager clears what was assigned, and
    // nothing can be assigned.
    [Fact]
    public void UnlicensedStaysUnlicensed()
    {
        using (var repo = CoreStart.Start())
        {
            Licensed(repo, 0);
            repo.Scalar("INSERT INTO licence (name, lic_type) VALUES ('anna', 4)");
            var f = new frmRaltazaLicenceManager();
            f.InitialiseScreen();
            Assert.Empty(f.lvwLicences.Items);
            Assert.Equal("0", f.txtRMNGLics.Text);

            new CAllaRixBILicence().SetUserLicence("anna", modSecure.eLicenseType.eRMNGLicense, false);
            Assert.Equal("", Licences(repo));
        }
    }

    // Starting the report manager licenses the user on this workstation while a seat is free, and
    // refuses the start when none is.
    [Theory]
    [InlineData(1, true)]
    [InlineData(0, false)]
    public void LaunchTakesAFreeLicence(int licences, bool starts)
    {
        using (var repo = CoreStart.Start())
        {
            var s = Licensed(repo, licences);
            s.set_Item("@LOGON_USER@", "anna");
            s.set_Item("LaunchMode", (int)modIxsaNixAdmin.eRunMode.eClient);
            var level = (modSecure.eLicenseType)modSecure.WSAccessLevel();
            void launch() => modSecure.AssertModeAuthorisation(modIxsaNixAdmin.eRunMode.eClient, level);
            if (starts)
            {
                launch();
                Assert.Equal("anna:4:" + modSysAPIs.GetWorkstationName(), Licences(repo));
            }
            else
            {
                Assert.Contains("require a license", Assert.ThrowsAny<Exception>(launch).Message);
                Assert.Equal("", Licences(repo));
            }
        }
    }

    // The standalone launcher lists the tenants of the chosen repository and starts a module only
    // for a company chosen and a user of that company.
    [Fact]
    public void StandaloneLauncherChecksCompanyAndUser()
    {
        using (var repo = CoreStart.Start())
        {
            LoginTests.Session(repo);
            repo.Scalar("INSERT INTO tenant (id, code) VALUES (1, 'ACME'), (2, 'BETA')");
            repo.Scalar("INSERT INTO tenant_accesors (tenant_id, accesor_id) VALUES (1, 5), (2, 8)");
            var f = new frmRaltazaStandaloneLaunch();
            f.cboDBType.Items.Add(new Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem("SQL Server", 5));
            f.DBTypeConnStrings = new object[,] { { 5 }, { repo.ConnectionString } };
            var launch = typeof(frmRaltazaStandaloneLaunch).GetMethod("LaunchModule", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance);
            string refusal() => Assert.ThrowsAny<Exception>(() => launch.Invoke(f, new object[] { 1 })).InnerException.Message;

            Assert.Equal("Please select database type", refusal());
            f.cboDBType.SelectedIndex = 0;
            Assert.Equal(new object[] { "ACME", "BETA" }, f.cboRaltazaCompany.Items.Cast<object>());
            Assert.Equal("Please select company", refusal());
            f.cboRaltazaCompany.SelectedIndex = 0;
            f.txtRaltazaUser.Text = "dora";
            Assert.Equal("User invalid on company ACME", refusal());
        }
    }
}

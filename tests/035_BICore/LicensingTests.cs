using System;
using System.Linq;
using BICore;
using FENVELIN.Tests;
using Microsoft.VisualBasic;
using Xunit;

// A run with no licence: the unloaded integration (as the start leaves it when no integration
// key is returned) gives no licences, no trial days and the integration's own licensing, unless a
// test sets what a loaded integration would report.
public class LicensingTests
{
    static Repository Start()
    {
        var repo = CoreStart.Start();
        var s = modMain.GSesh;
        s.set_Item("SolutionID", 33);
        s.set_Item("BypassTrial", 0);
        s.set_Item("LicenseLevel", -1);
        s.set_Item("SQLSVD", false);
        s.set_Item("SQLCESVD", false);
        s.set_Item("CompanyName", "");
        s.set_Item("RequestServerRegistered", false);
        return repo;
    }

    // The workstation check: with the serialisation licensing the integration reports, a company
    // without a licence record is refused; a classic edition without its hardware dongle likewise.
    [Theory]
    [InlineData(33, "NOT_SERIALISED")]
    [InlineData(2, "NO_DONGLE_INSTALLED")]
    public void WorkstationWithoutDongleIsRefused(int solution, string error)
    {
        using (var repo = Start())
        {
            modMain.GSesh.set_Item("SolutionID", solution);
            modMain.GIntegrator.Licensing.UsesEvdaviaLicensing = true;
            repo.Scalar("INSERT INTO company (id, name, serial_number) VALUES (1, 'Acme', '1234')");

            CoreStart.Raises(error, () => modMain.ElgnodChk());
        }
    }

    // The express edition (company EXPRESS, serial DEMO) keeps the administrator closed.
    [Fact]
    public void ExpressEditionRefusesTheAdministrator()
    {
        using (var repo = Start())
        {
            string name = modIxsaNixAdmin.gstrSystemName;
            try
            {
                modMain.GIntegrator.Licensing.UsesEvdaviaLicensing = true;
                repo.Scalar("INSERT INTO company (id, name, serial_number) VALUES (1, 'EXPRESS', 'DEMO')");

                modMain.SetVersionGlobals(true);

                Assert.True(modIxsaNixAdmin.gblnExpressVer);
                CoreStart.Raises("FUNCTION_UNAVAILABLE_TO_EXPRESS", () => modExpress.AssertEvdaviaExpressFeature(modExpress.eExpressDisabled.eDisAdminTool));
            }
            finally
            {
                modIxsaNixAdmin.gblnExpressVer = false;
                modIxsaNixAdmin.gstrSystemName = name;
            }
        }
    }

    // A feature the integration offers on trial, in free-licence mode: its days left are counted
    // against the workstation the validated integration names; with none to be had, none are left.
    [Fact]
    public void TrialFeatureIsRefusedWithoutTheIntegration()
    {
        using (Start())
        {
            modMain.GIntegrator.FeatureSupport.TrialingOfScheduling = true;
            modMain.GIntegrator.FeatureSupport.TrialDaysForScheduling = 30;
            modMain.GIntegrator.Licensing.FreeLicenseMode = true;

            CoreStart.Raises("TRIAL_FEATURE_EXPIRED", () => modTrialFeatures.AssertFeatureExpired(modTrialFeatures.eTrialableFeautures.eSchedulerCommand));
        }
    }

    // No report manager or administrator licence, but a trial mechanism: the launch rests on the
    // trial days, which the timebomb can't count without the validated integration.
    [Fact]
    public void UnlicensedLaunchStopsAtTheTrialCheck()
    {
        using (Start())
        {
            modMain.GIntegrator.Licensing.TrialMechanismDays = 30;

            Information.Err().Clear();
            Assert.ThrowsAny<Exception>(() => modSecure.AssertModeAuthorisation(modIxsaNixAdmin.eRunMode.eClient, modSecure.eLicenseType.eDisabledLicense));

            // the bridge is missing, or loads and refuses to validate
            Assert.Contains(Information.Err().Number, new[] { "COM_INTEROP_BRIDGE_LOAD_ERROR", "BRIDGE_COMPONENT_LOAD_ERROR" }
                .Select(k => ((CErrorII)modIxsaNixAdmin.GLOB.AXLentAdmin.Errors[k]).Number));
            Assert.Equal("", Convert.ToString(modMain.GSesh.get_Item("TimeBombDaysLeft")));
        }
    }
}

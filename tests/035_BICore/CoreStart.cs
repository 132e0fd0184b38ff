using System;
using BICore;
using Microsoft.VisualBasic;
using Xunit;
using FENVELIN.Tests;

// The globals modMain.Main builds before it loads the integration, where a run without an
// integration key stops; tests of the core's jobs begin here, behind that check, with the
// repository connection on a fresh database made from the schema file.
static class CoreStart
{
    public static Repository Start()
    {
        var repo = new Repository();
        modMain.GResourceManager = new CStringResfactory();
        modMain.GIntegrator = new CIntegrator();
        modMain.GResourceManager.LangaugeCode = "en";
        modIxsaNixAdmin.GLOB = new CGlobals();
        modMain.GSesh = new CSession();
        modMain.GIntegrationSesh = new CSession();
        modIxsaNixAdmin.GAPP = new CControl();
        modIxsaNixAdmin.GLOB.Logger = new CLogging();
        // A new connection for each repository, the core's and the security library's.
        modIxsaNixAdmin.GData = new BICore.CData();
        typeof(PLPLUGD.cLogin).Assembly.GetType("PLPLUGD.modPLPLUGD").GetField("GData").SetValue(null, null);
        modMain.GSesh.set_Item("SQLConnectTimeoutGlobal", 30);
        modMain.GSesh.set_Item("Conn", repo.ConnectionString);
        modIxsaNixStart.CreateOrConnectBaseMetaData();
        return repo;
    }

    // The call fails with the core's error of that key, as Err holds it.
    public static void Raises(string key, Action a)
    {
        Information.Err().Clear();
        Assert.ThrowsAny<Exception>(a);
        Assert.Equal(((CErrorII)modIxsaNixAdmin.GLOB.AXLentAdmin.Errors[key]).Number, Information.Err().Number);
    }
}

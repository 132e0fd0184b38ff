using BICore;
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
}

/*
 * Run modes passed to the startup and shutdown hooks, each given an explicit number from 1 to 35
 * in sequence.
 */
namespace Evdavia.NET.Integration.Interfaces
{
    /// <summary>
    /// No member is 0, so default(eCoreRunMode) or an unset field holds a value that matches no
    /// name; casting an int outside 1 to 35 also yields an unnamed value without error.
    /// </summary>
    public enum eCoreRunMode
    {
        eAdmin = 1,
        eClient = 2,
        eShortCut = 3,
        ePipFile = 4,
        eClientSnapIn = 5,
        eSerialise = 6,
        eShortCutGroup = 7,
        eWebServer = 8,
        eMetabaseUpdate = 9,
        eSecurityManager = 10,
        eShortCutGroupNoAbort = 11,
        eActiveX = 12,
        eRunReportRequest = 13,
        eSetConnection = 14,
        eSetDefaultPaths = 15,
        ePastelPartnerConfig = 16,
        eKillTimeBomb = 17,
        eKillTimeBombprompt = 18,
        eRunBatchScript = 19,
        eQueryTool = 20,
        eGenerateCube = 21,
        eOLAP = 22,
        eRepListFile = 23,
        eDemoDaysFile = 24,
        eTestVIPODBCInstall = 25,
        eVIPODBCInstall = 26,
        eKillTimeBombPastelPayrollOnceOff = 27,
        eExpireTimeBomb = 28,
        eETL = 29,
        eUpdateMetabase = 30,
        eSAAS = 31,
        eNoAction = 32,
        eUpdateConfigMetabase = 33,
        eRaltazaLicenceManager = 34,
        eRaltazaStandaloneLaunch = 35
    }
}

/*
 * Defines the dispatch-only COM contract for a payroll sync client and the event interface it
 * raises back to COM sinks. Callers set URL, TimeOut, the proxy and AuthenticationURL, call
 * GetCompanyInfo or Sync, then read GetResult, GetResultInfoXML, GetSeverity or GetXML. During a
 * run, SyncSteps reports the step count and UpdateStatus reports progress.
 */
using System;
using System.Runtime.InteropServices;

namespace PelvaNia.Payroll.SyncClient
{
    /// <summary>
    /// Late-bound clients bind to this interface and its members through these GUID and DispId
    /// values, so changing any of them breaks existing callers.
    /// </summary>
    [
        Guid("C2F10095-7D9D-455F-B5B8-1DA12AF2845C"),
        InterfaceType(ComInterfaceType.InterfaceIsIDispatch)
    ]

    public interface ISyncClient
    {
        /// <summary>
        /// Launch authentication and return TRUE if the user is
        /// authenticated properly or FALSE otherwise.
        /// </summary>
        [DispId(1)]
        bool Authenticate();

        [DispId(2)]
        string URL { get; set; }

        [DispId(3)]
        int TimeOut { get; set; }

        [DispId(4)]
        bool UseProxy { get; set; }

        [DispId(5)]
        void SetProxy(string strProxy, short Port, string strUser, string strPassword);

        [DispId(6)]
        void Cancel();

        [DispId(7)]
        bool GetCompanyInfo(string strExternalCoId, string strDesktopProductId);

        [DispId(8)]
        bool Sync(string strCoId,
                 string strDesktopProductId,
                 string strExternalCoId,
                 string strUserDefined);

        [DispId(9)]
        bool GetResult();

        [DispId(10)]
        string GetResultInfoXML();

        [DispId(11)]
        int GetSeverity();

        [DispId(12)]
        string GetXML();

        [DispId(13)]
        string AuthenticationURL { get; set; }

    }

    [
        Guid("2E65D022-C6AE-4FFA-ACD1-51ED0D04EDBA"),
        InterfaceType(ComInterfaceType.InterfaceIsIDispatch)
    ]
    public interface ISyncClientEvents
    {
        [DispId(1)]
        void SyncSteps(int lngSteps);

        [DispId(2)]
        void UpdateStatus(int lngCurStep, int lngSyncType, string strStatus);
    }

}

/*
 * Contract for a sync driver: connection settings such as URL, timeout, proxy, encoding and
 * configuration; account and company lookups; a sync run; and access to the last result's data,
 * info XML, outcome and severity. It also inherits the status and step events from
 * _ISyncDriverEvents.
 */
using System.Text;
using Sage.Sync.Meldevik.DataTypes;
using Sage.Sync.Meldevik.Xml;
using Sage.Sync.Meldevik.Configuration;

namespace Sage.Sync.Meldevik.Interfaces {

    public interface ISyncDriver : _ISyncDriverEvents {

        #region Public Properties

        string URL { get; set; }
        int TimeOut { get; set; }
        bool UseProxy { get; set; }
        ResultSeverity Severity { get; }
        ResultInfo ResultInfo { get; }
        MeldevikSyncConfiguration Configuration { get; set; }
        Encoding PayloadEncoding { get; set; }
        #endregion

        #region Public Methods

        void SetProxy(string strProxy, short Port, string strUser, string strPassword);
        bool AuthenticatePassport(string strEmail, string strPassword);

        bool GetCompanyInfo(string strEmail, string strPassword, string strExternalCoId, string strDesktopProductId);
        string GetXML();
        bool Sync(string strEmail, string strPassword, string strCoId, string strDesktopProductId, string strExternalCoId, string strUserDefined);
        string GetResultInfoXML();
        bool GetResult();
        void Cancel();
        int GetSeverity();

        #endregion
    }
}

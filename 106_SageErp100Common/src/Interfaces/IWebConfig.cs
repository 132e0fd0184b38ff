namespace Sage.Erp100.Common.Interfaces
{
    /// <summary>
    /// The rules read from the webconfig file that decide how an address is opened.
    /// </summary>
    public interface IWebConfig
    {
        void Reload();

        bool TestIeVersion(string address, System.Windows.Forms.WebBrowser browser);

        bool AllowPopups(string address);

        bool BlockPopups(string address);

        bool ShouldCache(string address);

        bool IsExternalLaunch(string address);

        bool IsUserBased(string address);

        bool IsLegacyWebView(string address);

        string IntergationUrl(string key);

        string RemapRedirect(string address);
    }
}

namespace Sage.Exchange.Properties
{
    /// <summary>
    /// Application settings of the assembly: the addresses of its web services.
    /// </summary>
    internal sealed class Settings : System.Configuration.ApplicationSettingsBase
    {
        public static Settings Default { get; } = (Settings)Synchronized(new Settings());

        [System.Configuration.ApplicationScopedSetting()]
        [System.Configuration.DefaultSettingValue("https://www.sagepayments.net/web_services/vterm_extensions/reporting.asmx")]
        public string Sage_Exchange_net_sagepayments_www_VTERM_REPORTING
        {
            get { return (string)this["Sage_Exchange_net_sagepayments_www_VTERM_REPORTING"]; }
            set { this["Sage_Exchange_net_sagepayments_www_VTERM_REPORTING"] = value; }
        }
    }
}

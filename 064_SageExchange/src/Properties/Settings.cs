namespace wsVault.Properties
{
    /// <summary>
    /// Application settings of the assembly: the addresses of its web services.
    /// </summary>
    internal sealed class Settings : System.Configuration.ApplicationSettingsBase
    {
        public static Settings Default { get; } = (Settings)Synchronized(new Settings());

        [System.Configuration.ApplicationScopedSetting()]
        [System.Configuration.DefaultSettingValue("https://www.sagepayments.net/web_services/wsVault/wsVault.asmx")]
        public string wsVault_net_sagepayments_www_wsVault
        {
            get { return (string)this["wsVault_net_sagepayments_www_wsVault"]; }
            set { this["wsVault_net_sagepayments_www_wsVault"] = value; }
        }

        [System.Configuration.ApplicationScopedSetting()]
        [System.Configuration.DefaultSettingValue("https://gateway.sagepayments.net/web_services/wsVault/wsVaultBankcard.asmx")]
        public string wsVault_net_sagepayments_gateway_wsVaultBankcard
        {
            get { return (string)this["wsVault_net_sagepayments_gateway_wsVaultBankcard"]; }
            set { this["wsVault_net_sagepayments_gateway_wsVaultBankcard"] = value; }
        }
    }
}

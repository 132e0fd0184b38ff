namespace Sage.Erp100.Launcher.State
{
    /// <summary>
    /// Registry used by the launcher
    /// </summary>
    public static class RegistryCommon
    {
        /// <summary>
        /// The hyperlinks key name
        /// </summary>
        public const string LauncherPagesSubkey = @"Software\Sage Software\MAS 90 Business Desktop\Pages";

        /// <summary>
        /// The launcher "Pages" subkey home page value name
        /// </summary>
        public const string LauncherPagesHomePageKey = "Home Page";

        /// <summary>
        /// The launcher "Pages" subkey tutorial page value name
        /// </summary>
        public const string LauncherPagesTutorialPageKey = "Tutorial Page";

        /// <summary>
        /// The launcher "Pages" subkey resource page value name
        /// </summary>
        public const string LauncherPagesResourcePageKey = "Resource Page";

        /// <summary>
        /// The launcher "Pages" subkey license page value name
        /// </summary>
        public const string LauncherPagesLicensePageKey = "License Page";

        /// <summary>
        /// The launcher settings key name
        /// </summary>
        public const string LauncherSettingsSubkey = @"Software\Sage Software\MAS 90 Business Desktop\Settings";

        /// <summary>
        /// The launcher "Settings" subkey copyright value name
        /// </summary>
        public const string LauncherSettingsCopyright = "Copyright";

        /// <summary>
        /// The launcher "Settings" subkey version value name
        /// </summary>
        public const string LauncherSettingsVersion = "Version";

        /// <summary>
        /// The launcher "Settings" subkey product extra value name
        /// </summary>
        public const string LauncherSettingsProductExtra = "ProductExtra";

        /// <summary>
        /// The launcher "Settings" subkey company value name
        /// </summary>
        public const string LauncherSettingsCompany = "Company";

        /// <summary>
        /// The launcher "Settings" subkey customer no value name
        /// </summary>
        public const string LauncherSettingsCustomerNo = "CustomerNo";

        /// <summary>
        /// The launcher "Settings" subkey serial no value name
        /// </summary>
        public const string LauncherSettingsSerialNo = "SerialNo";

        /// <summary>
        /// The launcher "Settings" subkey caption value name
        /// </summary>
        public const string LauncherSettingsCaption = "Caption";

        /// <summary>
        /// The launcher "Settings" subkey full caption value name
        /// </summary>
        public const string LauncherSettingsFullCaption = "FullCaption";

        /// <summary>
        /// The microsoft system information subkey name
        /// </summary>
        public const string MsSysInfoKey = @"Software\Microsoft\Shared Tools\MSInfo";
    }

    /// <summary>
    /// Defaults for UI state
    /// </summary>
    public static class UiStateDefaults
    {
        /// <summary>
        /// The file name
        /// </summary>
        public const string FileName = @"launcher.json";

        /// <summary>
        /// The skin name
        /// </summary>
        public const string SkinName = @"Office 2013";

        /// <summary>
        /// The enable delay value
        /// </summary>
        public const int EnableDelay = 500;

        /// <summary>
        /// The legacy web state
        /// </summary>
        public const bool LegacyWeb = false;

        /// <summary>
        /// The edge default context menus
        /// </summary>
        public const bool EdgeDefaultContextMenus = true;
    }
}

using System;
using System.Diagnostics.CodeAnalysis;
using Microsoft.Win32;
using Newtonsoft.Json;
using Sage.Erp100.Common;

namespace Sage.Erp100.Launcher.State
{
    /// <summary>
    /// Represents the registry state
    /// </summary>
    public class RegistryState
    {
        /// <summary>
        /// Gets the launcher "Pages" key and stores the associated name/value pairs
        /// </summary>
        private void GetLauncherPagesKeyValues()
        {
            // Built-in pages under the launcher folder are set first so that a missing key or
            // value keeps them.
            HomePage = PathingUtils.ResolvePath(@"{$launcher}\html\info-center\welcome.html");
            LicensePage = PathingUtils.ResolvePath(@"{$launcher}\html\license.htm");
            ResourcePage = PathingUtils.ResolvePath(@"{$launcher}\html\webres.htm");
            TutorialPage = PathingUtils.ResolvePath(@"{$launcher}\html\tutorials.htm");
            // The variable name says local machine, but the values are read from the current
            // user's hive.
            using (var localMachine = Registry.CurrentUser)
            using (var launcherPagesKey = localMachine.OpenSubKey(RegistryCommon.LauncherPagesSubkey))
            {
                // A missing subkey leaves every page at its built-in default, without throwing.
                if (launcherPagesKey != null)
                {
                    var value = launcherPagesKey.GetValue(RegistryCommon.LauncherPagesHomePageKey);
                    // Only a value that is present replaces the default; an empty string stored in
                    // the registry still wins.
                    HomePage = value == null ? HomePage : value.ToString();
                    value = launcherPagesKey.GetValue(RegistryCommon.LauncherPagesLicensePageKey);
                    LicensePage = value == null ? LicensePage : value.ToString();
                    value = launcherPagesKey.GetValue(RegistryCommon.LauncherPagesResourcePageKey);
                    ResourcePage = value == null ? ResourcePage : value.ToString();
                    value = launcherPagesKey.GetValue(RegistryCommon.LauncherPagesTutorialPageKey);
                    TutorialPage = value == null ? TutorialPage : value.ToString();
                }
            }
        }

        /// <summary>
        /// Gets the launcher "Settings" key and stores the associated name/value pairs
        /// </summary>
        private void GetLauncherSettingsKeyValues()
        {
            // Every text starts empty rather than null, so callers can show them when the key or a
            // value is absent.
            Copyright = string.Empty;
            Version = string.Empty;
            ProductExtra = string.Empty;
            Company = string.Empty;
            CustomerNumber = string.Empty;
            SerialNumber = string.Empty;
            Caption = string.Empty;
            FullCaption = string.Empty;

            // Reads from the current user hive, as the pages do; the variable names come from the
            // pages method.
            using (var localMachine = Registry.CurrentUser)
            using (var launcherPagesKey = localMachine.OpenSubKey(RegistryCommon.LauncherSettingsSubkey))
            {
                if (launcherPagesKey != null)
                {
                    var value = launcherPagesKey.GetValue(RegistryCommon.LauncherSettingsCopyright);
                    Copyright = value == null ? Copyright : value.ToString();
                    value = launcherPagesKey.GetValue(RegistryCommon.LauncherSettingsVersion);
                    Version = value == null ? Version : value.ToString();
                    value = launcherPagesKey.GetValue(RegistryCommon.LauncherSettingsProductExtra);
                    ProductExtra = value == null ? ProductExtra : value.ToString();
                    value = launcherPagesKey.GetValue(RegistryCommon.LauncherSettingsCompany);
                    Company = value == null ? Company : value.ToString();
                    value = launcherPagesKey.GetValue(RegistryCommon.LauncherSettingsCustomerNo);
                    CustomerNumber = value == null ? CustomerNumber : value.ToString();
                    value = launcherPagesKey.GetValue(RegistryCommon.LauncherSettingsSerialNo);
                    SerialNumber = value == null ? SerialNumber : value.ToString();
                    value = launcherPagesKey.GetValue(RegistryCommon.LauncherSettingsCaption);
                    Caption = value == null ? Caption : value.ToString();
                    value = launcherPagesKey.GetValue(RegistryCommon.LauncherSettingsFullCaption);
                    FullCaption = value == null ? FullCaption : value.ToString();
                }
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="RegistryState" /> class
        /// </summary>
        public RegistryState()
        {
            // Both reads happen at construction, so each new instance reads the registry again.
            GetLauncherPagesKeyValues();
            GetLauncherSettingsKeyValues();
        }

        #region Properties

        /// <summary>
        /// Gets or sets the home page address
        /// </summary>
        public string HomePage { get; set; }

        /// <summary>
        /// Gets or sets the tutorials page address
        /// </summary>
        public string TutorialPage { get; set; }

        /// <summary>
        /// Gets or sets the web resources page address
        /// </summary>
        public string ResourcePage { get; set; }

        /// <summary>
        /// Gets or sets the legal licensing page address
        /// </summary>
        public string LicensePage { get; set; }

        /// <summary>
        /// Gets or sets the program copyright text
        /// </summary>
        public string Copyright { get; set; }

        /// <summary>
        /// Gets or sets the program version text
        /// </summary>
        public string Version { get; set; }

        /// <summary>
        /// Gets or sets the program product extra text (e.g., build date and time)
        /// </summary>
        public string ProductExtra { get; set; }

        /// <summary>
        /// Gets or sets the registered company text
        /// </summary>
        public string Company { get; set; }

        /// <summary>
        /// Gets or sets the customer number text
        /// </summary>
        public string CustomerNumber { get; set; }

        /// <summary>
        /// Gets or sets the serial number text
        /// </summary>
        public string SerialNumber { get; set; }

        /// <summary>
        /// Gets or sets the program caption text
        /// </summary>
        public string Caption { get; set; }

        /// <summary>
        /// Gets or sets the program full caption text
        /// </summary>
        public string FullCaption { get; set; }

        #endregion Properties
    }
}

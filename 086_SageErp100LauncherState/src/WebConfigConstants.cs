namespace Sage.Erp100.Launcher.State
{
    /// <summary>
    /// Caches the string constants used for webConfig file data
    /// </summary>
    internal static class WebConfigConstants
    {
        /// <summary>
        /// The filename of the webconfig
        /// </summary>
        public const string FileName = "webconfig";

        /// <summary>
        /// String defining the command to be used for launching external applications
        /// </summary>
        public const string LaunchExternal = "[LaunchExternal]";
    
        /// <summary>
        /// String defining the minimum required IE version
        /// </summary>
        public const string RequiredIeVersion = "[RequiredIEVersion]";

        /// <summary>
        /// String defining the location of the integration code
        /// </summary>
        public const string Integration = "[Integration]";

        /// <summary>
        /// Defines the disabling of window open events and specifying a redirect URL
        /// </summary>
        public const string BlockNewWindow = "[BlockNewWindow]";

        /// <summary>
        /// Defines the disabling of new hosted instances on the start page
        /// </summary>
        public const string DisableHostedNewWindow = "[DisableHostedNewWindow]";

        /// <summary>
        /// Defines the disabling of window state persistence
        /// </summary>
        public const string DisablePersistence = "[DisablePersistence]";

        /// <summary>
        /// Defines the enabling of window state persistence on a per-user basis
        /// </summary>
        public const string UserBasedPersistence = "[UserBasedPersistence]";

    /// <summary>
    /// Section marker in the webconfig file, written with square brackets like the other section
    /// names here. Each bracketed name has a matching WebConfigParseState member. Adding a section
    /// needs both a constant here and a parse state, or the section's lines have no state to belong
    /// to.
    /// </summary>
    public const string LegacyWebView = "[LegacyWebView]";

    /// <summary>
    /// Defines the use of a custom start page
    /// </summary>
    public const string RemapRedirect = "[RemapRedirect]";

        /// <summary>
        /// The location of the IE version registry setting
        /// </summary>
        public const string IeVersionKey = @"Software\Microsoft\Internet Explorer";

        /// <summary>
        /// The error template setting
        /// </summary>
        public const string UnsupportedTemplateKey = "Template=";

        /// <summary>
        /// Initial setting value for error template
        /// </summary>
        public const string UnsupportedTemplateValue = @"{$launcher}\html\unsupported.html";
    }
}

namespace Sage.Erp100.Common
{
    /// <summary>
    /// Defined constants for the main form and some world ids' that should not
    /// conflict.
    /// </summary>
    public static class AppConstants
    {
        //
        // Version information.
        //

        public const string MainForm = "MainForm";
        /// <summary>
        /// This holds a year-like number rather than an assembly version.
        /// </summary>
        public const int Version = 2016;

        //
        // Constants for messaging.
        //

        public const int DebugModeChanged = 301;
        public const int SaveFavorites = 302;
        public const int LoadFavorites = 303;

        //
        // Global constants.
        //

        /// <summary>
        /// The merchant service page that will make the application
        /// think its running in restricted (true) mode.
        /// </summary>
        public const string MerchantIntegrationKey = "SpsMerchant";

        /// <summary>
        /// The cloud dashboard integration point.
        /// </summary>
        public const string DashboardIntegrationKey = "SpsDashboard";

        public const string HomePageKey = "HomePage";

        /// <summary>
        /// The subscription redirect when basic is activated (and wasn't before).
        /// </summary>
        public const string SubscriptionRedirect = "https://www.vendor.example/en-us/products/erp-cloud";

        /// <summary>
        /// The UI mode with the current application.
        /// </summary>
        public const SubscriptionMode UiMode = SubscriptionMode.None;
    }
}

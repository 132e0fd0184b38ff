/*
 * Holds per-environment service addresses, configuration key names, account status strings and the
 * API region. The Environments enum members act as indexes into the three private address arrays,
 * and the three lookup methods at the bottom cast an enum value to int to pick the matching entry.
 * The arrays and the enum must therefore stay in the same order and have the same length.
 */
namespace Lorvovia.BankingCloud.Common
{
    /// <summary>
    /// Defines the set of constants that identify the possible environments
    /// </summary>
    public enum Environments
    {
        /// <summary>
        /// Prod is 0, PreProd is 1 and Qa is 2. These numbers are the array positions used below,
        /// so adding or reordering members changes which address each environment gets.
        /// </summary>
        Prod,
        PreProd,
        Qa
    }

    /// <summary>
    /// Class to define Constants
    /// </summary>
    public static class Constants
    {
        /// <summary>
        /// Holds one entry per environment, in enum order: production, pre-production, then QA.
        /// </summary>
        private static readonly string[] _apiServiceUrl = new[]
        {
            "https://www.feedgate.example/api/v1",
            "https://pp.feedgate.example/api/v1",
            "https://qa.feedgate.example/api/v1"
        };

        private static readonly string[] _tokenServiceUrl = new[]
        {
            "https://www.authgate.example/api/v1",
            "https://pp.authgate.example/api/v1",
            "https://qa.authgate.example/api/v1"
        };

        private static readonly string[] _webUIEndpoint = new[]
        {
            "https://portal.ledgerline.example",
            "https://pp-portal.ledgerline.example",
            "https://qa-portal.ledgerline.example"
        };

        public const string ResourceFile = "/Lorvovia.BankingCloud;component/Resources/Lorvovia.xaml";
        public const string NullString = "null";

        public const string LogLevelKey = "LogLevel";
        public const string LogDaysKey = "LogDays";
        public const string EnvironmentKey = "Environment";
        public const string TokenKey = "Token";
        public const string CustomerNoKey = "accountNumber";
        public const string SerialNoKey = "serialNumber";

        public const string OrganizationKey = "Organization";
        public const string ProductIdKey = "ProductId";
        public const string ProductNameKey = "ProductName";
        public const string LearnMoreUrlKey = "LearnMoreUrl";
        public const string SupportNumberKey = "SupportNumber";

        public const string ProviderHeaderKey = "ProviderHeader";
        public const string BatchSizeKey = "BatchSize";
        public const string DebugModeKey = "DebugMode";

        public const string AccountPending = "pending";
        public const string AuthRequired = "authRequired";
        public const string Active = "active";

        // US Version 
        public const string ApiRegion = "US";

        /// <summary>
        /// Environments.PreProd casts to 1, so this returns the second API entry. A value outside 0
        /// to 2, such as (Environments)3, throws IndexOutOfRangeException.
        /// </summary>
        public static string ApiServiceUrl(Environments index) => _apiServiceUrl[(int)index];
        public static string TokenServiceUrl(Environments index) => _tokenServiceUrl[(int)index];
        public static string WebUIEndpoint(Environments index) => _webUIEndpoint[(int)index];
    }
}

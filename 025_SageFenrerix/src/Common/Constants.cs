namespace Sage.Fenrerix.Common
{
    using System;

    /// <summary>
    /// Assigns the Identify base endpoints.
    /// </summary>
    public static class Constants
    {
        /// <summary>
        /// Key used in config file to select correct endpoint
        /// </summary>
        public const string DeveloperIdKey = "DeveloperId";
        
        /// <summary>
        /// Key use in config file to select environment.
        /// </summary>
        public const string EnvironmentKey = "Environment";
        
        /// <summary>
        /// Key used to validate the environment.
        /// </summary>
        public const string ValidEnvironmentsKey = "ValidEnvironments";

        /// <summary>
        /// Parameter name for attachments.
        /// </summary>
        public const string FileAttachmentName = "file[file]";
        
        /// <summary>
        /// Valid file extension for attachments.
        /// </summary>
        public const string FileAttachmentExt = ".pdf";
        
        /// <summary>
        /// Maximum allowable size for an attachment.
        /// </summary>
        public const int FileAttachmentMaxSize = 5242880;

        /// <summary>
        /// Stored URLs for API services.
        /// </summary>
        private static readonly string[] _apiBaseUrl = { "https://api.gateway.example", "https://api.sandbox.gateway.example" };

        /// <summary>
        /// Consuming developer's unique identifier
        /// </summary>
        private static readonly string[] _developerId = { "YOUR_PRODUCTION_DEVELOPER_ID", "YOUR_SANDBOX_DEVELOPER_ID" };

        /// <summary>
        /// Gets the development the id for the specified environment.
        /// </summary>
        /// <param name="index">Prod or Sandbox</param>
        /// <returns></returns>
        public static string ApiBaseUrl(Environments index)
        {
            // Indexed by the enum value, so this array's order must match Environments: Production
            // is 0, Sandbox is 1.
            return _apiBaseUrl[(int)index];
        }

        /// <summary>
        /// Gets the development the id for the specified environment.
        /// </summary>
        /// <param name="index">Prod or Sandbox</param>
        /// <returns></returns>
        public static string DeveloperId(Environments index)
        {
            // Same index order as the URL array; any new environment needs an entry in both
            // arrays.
            return _developerId[(int)index];
        }
    }
}

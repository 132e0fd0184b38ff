namespace Sage.Fenrerix.Common
{
    /// <summary>
    /// Valid MediaTypes.
    /// </summary>
    public static class MediaTypes
    {
        /// <summary>
        /// JSON content type
        /// </summary>
        public const string ApplicationJson = "application/json";

        /// <summary>
        /// PDF content type.
        /// </summary>
        public const string ApplicationPdf = "application/pdf";

        /// <summary>
        /// Plain text content type.
        /// </summary>
        public const string TextPlain = "text/plain";
    }
}

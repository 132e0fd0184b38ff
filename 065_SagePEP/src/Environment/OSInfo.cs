namespace Sage.PEP.Environment
{
    /// <summary>
    /// Names the operating system for the OperatingSystem field.
    /// </summary>
    internal static class OSInfo
    {
        /// <summary>
        /// Platform, version and service pack as one text, e.g. "Microsoft Windows NT 6.1.7601
        /// Service Pack 1".
        /// </summary>
        internal static string GetOSVersion()
        {
            return System.Environment.OSVersion.VersionString;
        }
    }
}

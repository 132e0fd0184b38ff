namespace Sage.Erp100.Launcher
{
    /// <summary>
    /// Default strings and file names used by the about form.
    /// </summary>
    [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1710:IdentifiersShouldHaveCorrectSuffix", Justification = "Data suffix used.")]
    public static class AboutFormDataDefaults
    {
        /// <summary>
        /// A bare file name with no directory part.
        /// </summary>
        public const string FileName = "mnuabt.txt";
        /// <summary>
        /// The compiler joins these literals into one constant string.
        /// </summary>
        public const string WarningText = "Warning: Copyright law and international "
            + "treaties protect this computer program. Severe civil and "
            + "criminal penalties may result from unauthorized "
            + "reproduction or distribution of this program, or any "
            + "portion of it. Sage Software, Inc. will prosecute to the "
            + "maximum extent possible under the law.";
        public const string SageWebsiteUrl = "https://www.vendor.example/en-us/";
    }
}

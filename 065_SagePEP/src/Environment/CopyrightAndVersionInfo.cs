namespace Sage.PEP.Environment
{
    public static class CopyrightAndVersionInfo
    {
        // shared copyright, author, version
        public const string AssemblyCompany = "Northwind Labs";
        public const string AssemblyProduct = "PEP by Northwind Labs";
        public const string AssemblyCopyright = "(c) Copyright 2009 Northwind Labs.  All rights reserved.";
        public const string AssemblyTrademark = "";
        /// <summary>
        /// Holds the same value as AssemblyFileVersion, so a version change needs both edited.
        /// </summary>
        public const string AssemblyVersion = "1.0.0.0043";
        public const string AssemblyFileVersion = "1.0.0.0043";
    }
}

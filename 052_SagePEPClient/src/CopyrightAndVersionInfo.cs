#region Using directives

using System.Reflection;

#endregion

namespace Sage.PEP.Client
{
    /// <summary>
    /// Summary description for CopyrightAndVersionInfo.
    /// </summary>
    public static class CopyrightAndVersionInfo
    {
        /// <summary>
        /// The Company that owns this product
        /// </summary>
        public const string AssemblyCompany = "Sage Software, Inc.";

        /// <summary>
        /// Name of product 
        /// </summary>
        public const string AssemblyProduct = "PEP by Sage";

        /// <summary>
        /// Copyright of product
        /// </summary>
        public const string AssemblyCopyright = @"(c) Copyright 2009 Sage Software, Inc.  All rights reserved.";

        /// <summary>
        /// Trademark of product
        /// </summary>
        public const string AssemblyTrademark = @"";

        /// <summary>
        /// Keep this equal to AssemblyFileVersion. Each part parses as a number, so the fourth part
        /// reads as 43 and the leading zeros only pad the text.
        /// </summary>
        public const string AssemblyVersion = "1.0.0.0043";
        /// <summary>
        /// Must match AssemblyVersion above; change both together.
        /// </summary>
        public const string AssemblyFileVersion = @"1.0.0.0043";
    }
}

/*
 * Assembly metadata strings kept as constants, so they can serve as attribute arguments; const
 * values are copied into each assembly that uses them at build time, so changing one requires
 * rebuilding those assemblies.
 */
using System.Reflection;

namespace Sage.Sync.ClientAssemblies.Common {
	internal static class CopyrightAndVersionInfo {
		public const string AssemblyConfiguration = "Release";
		public const string AssemblyCompany = "Sage";
		public const string AssemblyProduct = "Direct Deposit Client Libraries";
		public const string AssemblyCopyright = "(c) Copyright 2020 Sage Software, Inc.  All rights reserved.";
		public const string AssemblyTrademark = "";
        public const string AssemblyVersion = "2.10.00.0010";
        public const string AssemblyFileVersion = "2.10.00.0010";
	}
}

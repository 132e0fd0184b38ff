/*
 * Constants the manager uses for the window title, help file, connect product code, views
 * subfolder and registry key and value.
 */
namespace Sage.Erp100.Launcher.Bie {
	public static class BieCommon {
		public const string Title = "Business Insights Explorer";
		public const string HelpFile = "bie.chm";
		public const string Product = "MAS90";
		public const string Path = "BIExplorer\\Views";
		public const string RegistryPath = @"Software\Sage Software\BIE Explorer\Products\MAS90";
		public const string RegistryValue = "ViewsPath";
	}
}

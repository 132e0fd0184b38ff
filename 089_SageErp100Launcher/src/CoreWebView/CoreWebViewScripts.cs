/*
 * Names two scripts as string constants so callers share one spelling.
 */
namespace Sage.Erp100.Launcher.CoreWebView
{
	/// <summary>
	/// Script Names
	/// </summary>
	public static class CoreWebViewScripts
	{
		public const string DomLoaded = "domLoaded";
		public const string ContextMenu = "contextMenu";
	}
}

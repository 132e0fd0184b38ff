/*
 * Names three web events as lowercase string constants so comparisons share one spelling.
 */
namespace Sage.Erp100.Launcher.CoreWebView
{
	/// <summary>
	/// Web Event Names
	/// </summary>
	public static class WebEvents
	{
		public const string ShortcutIcon = "shortcuticon";
		public const string ContextMenu = "contextmenu";
		public const string Scroll = "scroll";
	}
}

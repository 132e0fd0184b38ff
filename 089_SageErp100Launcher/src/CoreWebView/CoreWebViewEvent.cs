namespace Sage.Erp100.Launcher.CoreWebView
{
	/// <summary>
	/// CoreWebView: Page Event
	/// </summary>
	public class CoreWebViewEvent
	{
		/// <summary>
		/// Gets or sets the web event type
		/// </summary>
		public string WebEvent { get; set; }

		/// <summary>
		/// Gets or sets the content for the event
		/// </summary>
		public string Content { get; set; }

		/// <summary>
		/// Gets or sets the x coordinate for the event with respect to the browser.
		/// </summary>
		public int ClientX { get; set; }

		/// <summary>
		/// Gets or sets the y coordinate for the event with respect to the browser.
		/// </summary>
		public int ClientY { get; set; }
	}
}

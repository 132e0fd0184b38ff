namespace Sage.Erp100.Launcher.CoreWebView
{
	using System;
	using System.ComponentModel;
	using System.Drawing;
	using System.Windows.Forms;
	using DevExpress.Utils;
	using DevExpress.XtraBars;
	using Sage.Erp100.Common;

	/// <summary>
	/// CoreWebView: ContextMenu
	/// </summary>
	public static class CoreWebViewContextMenu
	{
		#region Constructor

		/// <summary>
		/// Static initializer
		/// </summary>
		static CoreWebViewContextMenu()
		{
			// The menu is built once per process, so the manager lookup below only sees the main
			// form if it is already open when this class is first touched.
			CreateMenuItems();
		}

		#endregion

		#region Show Context Menu

		/// <summary>
		/// Shows the context menu
		/// </summary>
		/// <param name="sourceEvent">Webbrowser event</param>
		/// <param name="edge">Webbrowser</param>
		/// <param name="point">Popup point</param>
		public static void ShowPopup(CoreWebViewEvent sourceEvent, WebTaskEdge edge, Point point)
		{
			if (sourceEvent == null || edge == null)
			{
				return;
			}

			// The event and browser are kept in static fields because the item click handlers read
			// them later; each new popup replaces them.
			_event = sourceEvent;
			_edge = edge;

			// A value of "text=" is a page
			// A value of "text=.." is a page/text selection
			// A value of "link=.." is a link
			if (_event.Content.StartsWith(TextTag))
			{
				// The tag is stripped in place, so after this call Content holds only the selected
				// text or link address, never the prefix.
				_event.Content = _event.Content.Substring(TextTag.Length);
				// An empty or whitespace-only selection counts as a click on the page itself.
				if (string.IsNullOrWhiteSpace(_event.Content))
				{
					InvokePagePopup(point);
				}
				else
				{
					InvokeCopyPopup(point);
				}
			}
			else if (sourceEvent.Content.StartsWith(LinkTag))
			{
				_event.Content = _event.Content.Substring(LinkTag.Length);
				InvokeLinkPopup(point);
			}
		}

		/// <summary>
		/// Shows the page popup menu
		/// </summary>
		/// <param name="point">Popup point</param>
		private static void InvokePagePopup(Point point)
		{
			// Navigation availability is read fresh on every popup because the history changes
			// between clicks.
			_backItem.Enabled = _edge.CanGoBack;
			_forwardItem.Enabled = _edge.CanGoForward;

			// All popups share one menu, so the links of the previous layout must be cleared
			// before new items are added.
			_contextMenu.ItemLinks.Clear();

			_contextMenu.MenuCaption = PageCaption;
			_contextMenu.AddItem(_backItem);
			_contextMenu.AddItem(_forwardItem);
			_contextMenu.AddItem(_reloadItem);
			_contextMenu.AddItem(_printItem).BeginGroup = true;
			_contextMenu.AddItem(_inspectItem).BeginGroup = true;
			_contextMenu.ShowPopup(point);
		}

		/// <summary>
		/// Shows the copy popup menu
		/// </summary>
		/// <param name="point">Popup point</param>
		private static void InvokeCopyPopup(Point point)
		{
			_contextMenu.ItemLinks.Clear();

			_contextMenu.MenuCaption = CopyCaption;
			_contextMenu.AddItem(_copyItem);
			_contextMenu.AddItem(_inspectItem).BeginGroup = true;
			_contextMenu.ShowPopup(point);
		}

		/// <summary>
		/// Shows the link popup menu
		/// </summary>
		/// <param name="point">Popup point</param>
		private static void InvokeLinkPopup(Point point)
		{
			// Lower-casing makes the scheme check case-insensitive; "https" also passes because it
			// starts with "http".
			var link = _event.Content.ToLower();
			var validLink = link.StartsWith(Uri.UriSchemeHttp) || link.StartsWith(Uri.UriSchemeFile);

			// Links with other schemes can still be copied but not opened.
			_openTabItem.Enabled = validLink;
			_openWindowItem.Enabled = validLink;

			_contextMenu.ItemLinks.Clear();

			_contextMenu.MenuCaption = LinkCaption;
			_contextMenu.AddItem(_openTabItem);
			_contextMenu.AddItem(_openWindowItem);
			_contextMenu.AddItem(_copyLinkItem).BeginGroup = true;
			_contextMenu.AddItem(_inspectItem).BeginGroup = true;
			_contextMenu.ShowPopup(point);
		}

		/// <summary>
		/// Gets the bar manager instance
		/// </summary>
		/// <returns>Bar manager instance</returns>
		private static BarManager GetManager()
		{
			// Returns null when no form named "MainForm" is open or it is not a ribbon form,
			// leaving the menu without a manager.
			var form = Application.OpenForms["MainForm"] as DevExpress.XtraBars.Ribbon.RibbonForm;
			return form?.Ribbon.Manager;
		}

		/// <summary>
		/// Creates the context menu
		/// </summary>
		private static void CreateMenuItems()
		{
			// Initialize menu instances
			_contextMenu = new PopupMenu(GetManager())
			{
				MenuCaption = PageCaption,
				ShowCaption = true
			};

			_backItem = new BarButtonItem()
			{
				Caption = BackCaption,
				ImageIndex = ImageUtils.SmallImageIndex("back"),
				ItemShortcut = new BarShortcut(Keys.LButton | Keys.MButton | Keys.Space | Keys.Alt),
				ShowItemShortcut = DefaultBoolean.True
			};
			_forwardItem = new BarButtonItem()
			{
				Caption = ForwardCaption,
				ImageIndex = ImageUtils.SmallImageIndex("forward"),
				ItemShortcut = new BarShortcut(Keys.LButton | Keys.RButton | Keys.MButton | Keys.Space | Keys.Alt),
				ShowItemShortcut = DefaultBoolean.True
			};
			_reloadItem = new BarButtonItem()
			{
				Caption = ReloadCaption,
				ItemShortcut = new BarShortcut(Keys.R | Keys.Control),
				ShowItemShortcut = DefaultBoolean.True
			};
			_printItem = new BarButtonItem()
			{
				Caption = PrintCaption,
				ItemShortcut = new BarShortcut(Keys.P | Keys.Control),
				ShowItemShortcut = DefaultBoolean.True
			};
			_inspectItem = new BarButtonItem()
			{
				Caption = InspectCaption,
				ImageIndex = ImageUtils.SmallImageIndex("info"),
				ItemShortcut = new BarShortcut(Keys.I | Keys.Shift | Keys.Control),
				ShowItemShortcut = DefaultBoolean.True
			};
			_openTabItem = new BarButtonItem()
			{
				Caption = OpenTabCaption,
			};
			_openWindowItem = new BarButtonItem()
			{
				Caption = OpenWindowCaption,
				ImageIndex = ImageUtils.SmallImageIndex("openwindow")
			};
			_copyLinkItem = new BarButtonItem()
			{
				Caption = CopyLinkCaption,
			};
			_copyItem = new BarButtonItem()
			{
				Caption = CopyTextCaption,
				ItemShortcut = new BarShortcut(Keys.C | Keys.Control),
				ShowItemShortcut = DefaultBoolean.True
			};

			// Bind events
			_contextMenu.BeforePopup += new CancelEventHandler(OnBeforePopup);
			// Closing the menu undoes the scroll listener added before it opened, so the two
			// handlers must stay paired.
			_contextMenu.CloseUp += new EventHandler(OnCloseUp);
			_backItem.ItemClick += new ItemClickEventHandler(OnBackItemClick);
			_forwardItem.ItemClick += new ItemClickEventHandler(OnForwardItemClick);
			_reloadItem.ItemClick += new ItemClickEventHandler(OnReloadItemClick);
			_printItem.ItemClick += new ItemClickEventHandler(OnPrintItemClick);
			_inspectItem.ItemClick += new ItemClickEventHandler(OnInspectItemClick);
			_openTabItem.ItemClick += new ItemClickEventHandler(OnOpenTabItemClick);
			_openWindowItem.ItemClick += new ItemClickEventHandler(OnOpenWindowItemClick);
			_copyLinkItem.ItemClick += new ItemClickEventHandler(OnCopyLinkItemClick);
			_copyItem.ItemClick += new ItemClickEventHandler(OnCopyItemClick);
		}

		/// <summary>
		/// OnCloseUp
		/// </summary>
		/// <param name="sender">Source of the event</param>
		/// <param name="e">Event arguments</param>
		private static async void OnCloseUp(object sender, EventArgs e)
		{
			if (_edge != null)
			{
				await _edge.Execute(RemoveScrollScript);
			}
		}

		/// <summary>
		/// OnBeforePopup
		/// </summary>
		/// <param name="sender">Source of the event</param>
		/// <param name="e">Event arguments</param>
		private static async void OnBeforePopup(object sender, CancelEventArgs e)
		{
			if (_edge != null)
			{
				await _edge.Execute(AddScrollScript);
			}
		}

		/// <summary>
		/// OnCopyItemClick
		/// </summary>
		/// <param name="sender">Source of the event</param>
		/// <param name="e">Event arguments</param>
		private static void OnCopyItemClick(object sender, ItemClickEventArgs e)
		{
			// Content has already had its "text=" prefix removed by ShowPopup.
			Clipboard.SetText(_event.Content);
		}

		/// <summary>
		/// OnCopyLinkItemClick
		/// </summary>
		/// <param name="sender">Source of the event</param>
		/// <param name="e">Event arguments</param>
		private static void OnCopyLinkItemClick(object sender, ItemClickEventArgs e)
		{
			Clipboard.SetText(_event.Content);
		}

		/// <summary>
		/// OnOpenWindowItemClick
		/// </summary>
		/// <param name="sender">Source of the event</param>
		/// <param name="e">Event arguments</param>
		private static void OnOpenWindowItemClick(object sender, ItemClickEventArgs e)
		{
			_edge?.OpenNewWindow(_event.Content);
		}

		/// <summary>
		/// OnOpenTabItemClick
		/// </summary>
		/// <param name="sender">Source of the event</param>
		/// <param name="e">Event arguments</param>
		private static void OnOpenTabItemClick(object sender, ItemClickEventArgs e)
		{
			_edge?.OpenNewTab(_event.Content);
		}

		/// <summary>
		/// OnInspectItemClick
		/// </summary>
		/// <param name="sender">Source of the event</param>
		/// <param name="e">Event arguments</param>
		private static void OnInspectItemClick(object sender, ItemClickEventArgs e)
		{
			_edge?.Inspect();
		}

		/// <summary>
		/// OnPrintItemClick
		/// </summary>
		/// <param name="sender">Source of the event</param>
		/// <param name="e">Event arguments</param>
		private static async void OnPrintItemClick(object sender, ItemClickEventArgs e)
		{
			// Document print
			if (_edge != null)
			{
				await _edge.Execute(PrintScript);
			}
		}

		/// <summary>
		/// OnReloadItemClick
		/// </summary>
		/// <param name="sender">Source of the event</param>
		/// <param name="e">Event arguments</param>
		private static void OnReloadItemClick(object sender, ItemClickEventArgs e)
		{
			_edge?.Reload();
		}

		/// <summary>
		/// OnForwardItemClick
		/// </summary>
		/// <param name="sender">Source of the event</param>
		/// <param name="e">Event arguments</param>
		private static void OnForwardItemClick(object sender, ItemClickEventArgs e)
		{
			// Availability is checked again because history may have changed while the menu was
			// open.
			if (_edge?.CanGoForward ?? false)
			{
				_edge.Navigate(true);
			}
		}

		/// <summary>
		/// OnBackItemClick
		/// </summary>
		/// <param name="sender">Source of the event</param>
		/// <param name="e">Event arguments</param>
		private static void OnBackItemClick(object sender, ItemClickEventArgs e)
		{
			if (_edge?.CanGoBack ?? false)
			{
				_edge.Navigate(false);
			}
		}

		#endregion

		#region Private Fields

		/// <summary>
		/// These scripts assume the page defines a global scrollEvent function.
		/// </summary>
		private const string AddScrollScript = "window.addEventListener('scroll', scrollEvent);";
		private const string RemoveScrollScript = "window.removeEventListener('scroll', scrollEvent);";
		private const string PrintScript = "window.print();";

		private const string PageCaption = "Page";
		private const string LinkCaption = "Link";
		private const string CopyCaption = "Copy Text";
		private const string BackCaption = "Back";
		private const string ForwardCaption = "Forward";
		private const string ReloadCaption = "Reload";
		private const string PrintCaption = "Print";
		private const string InspectCaption = "Inspect";
		private const string OpenTabCaption = "Open link in new tab";
		private const string OpenWindowCaption = "Open link in new window";
		private const string CopyLinkCaption = "Copy Link";
		private const string CopyTextCaption = "Copy";

		/// <summary>
		/// Content from the page begins with one of these tags; anything else shows no menu.
		/// </summary>
		private const string TextTag = "text=";
		private const string LinkTag = "link=";

		private static PopupMenu _contextMenu;

		// Page menu options
		private static BarButtonItem _backItem;
		private static BarButtonItem _forwardItem;
		private static BarButtonItem _reloadItem;
		private static BarButtonItem _printItem;
		private static BarButtonItem _inspectItem;

		// Link menu options
		private static BarButtonItem _openTabItem;
		private static BarButtonItem _openWindowItem;
		private static BarButtonItem _copyLinkItem;

		// Copy menu options
		private static BarButtonItem _copyItem;

		/// <summary>
		/// Set by ShowPopup and read by the click handlers; null until the first popup.
		/// </summary>
		private static CoreWebViewEvent _event;
		private static WebTaskEdge _edge;

		#endregion
	}
}

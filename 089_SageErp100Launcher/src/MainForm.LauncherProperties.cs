/*
 * Sets up the launcher's main ribbon form and exposes the properties that other parts of the
 * launcher read and set through ILauncher. The constructor builds the UI state, home page wrapper,
 * web task manager and skin gallery, then two-way binds the sort and web option check items to
 * that state. Several setters do more than store a value: they copy it into status bar captions,
 * close user-based web tasks when the user changes, or rebuild the public favorites watcher when
 * the server path changes. SendApiToken hands a token to the native side through a window property
 * and a named event. Dispose releases the watcher and both wait handles.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Helpers;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraNavBar;
using log4net;
using Sage.Erp100.Common;
using Sage.Erp100.Common.Interfaces;
using Sage.Erp100.Launcher.Command;
using Sage.Erp100.Launcher.Data.Interfaces;
using Sage.Erp100.Launcher.State;
using Sage.Erp100.Native;

namespace Sage.Erp100.Launcher
{
	public partial class MainForm : RibbonForm, ILauncher
	{
		#region Fields

		private readonly Dictionary<string, string> _taskImages = new Dictionary<string, string>();
		private readonly RenameForm _rename = new RenameForm();
		private readonly List<string> _disabledTasks = new List<string>();
		private readonly List<BarItem> _mirrorItems = new List<BarItem>();
		private readonly List<ILauncherElement> _favoriteElements = new List<ILauncherElement>();
		/// <summary>
		/// Created signaled, so waits on it pass until something resets it; it is released in
		/// Dispose.
		/// </summary>
		private readonly ManualResetEvent _resetEvent = new ManualResetEvent(true);
		/// <summary>
		/// Starts true, so a first assignment of false gets past the equality check in
		/// DashboardEnabled and disables the dashboard items.
		/// </summary>
		private bool _dashboardEnabled = true;
		private bool _showFavorites = true;
		private bool _showWebContent = true;
		private bool _showRecent = true;

		#endregion
		#region MainForm

		public MainForm()
		{
			InitializeComponent();
			_scale = -1;

			//
			// Call the constructors
			//

			_state = new UiState(true, CommandHandler.NonSubscription);
			_webConfig = new WebConfig();
			// When the HomePage setting is empty, a launcher-relative welcome page is used, and
			// the {$launcher} token is passed on as written.
			_homePage = new HomePageWrapper(_log,
				String.IsNullOrEmpty(Properties.Settings.Default.HomePage)
					? @"{$launcher}\html\info-center\welcome.html"
					: Properties.Settings.Default.HomePage,
				_webConfig.IntergationUrl("HomePage"));
			// Subscribed before the rest of the setup, so state changes made later in the
			// constructor reach StateOnPropertyChanged.
			_state.PropertyChanged += StateOnPropertyChanged;
			_flags = LoadFlags.Support;
			CustomerId = _state.RegistryGroup.CustomerNumber;
			SetLoggingLocation();
			SetLoggingLevel(_state.LoggingLevel);
			_log.Info(new string('-', 80));
			_log.Info("Launcher started");
			// The handle's validity is only logged, so construction goes on even when the named
			// event could not be created.
			_spsWaitHandle = new NativeEvent(NativeMethods.CreateEvent("SpsApiTokenEvent"));
			_log.Info($"Aquired valid SPS event handle: {_spsWaitHandle.IsValid}");

			//
			// Bind to event handlers
			//

			_rename.OnRename += OnItemRename;

			// Setup the command executer
			_messageValues = CommandMessageParams.ToDictionary();
			// This one is launcher specific
			_messageValues.Add(301, "DebugModeChanged");

			//
			// Initialize the boot sequence
			//

			ImageUtils.SmallImages = ImageCollection;
			ImageUtils.LargeImages = ImageCollectionLarge;
			_webTaskMgr = new WebTaskManager(this, tabWeb);
			barAndDockingController.AppearancesRibbon.FormCaption.Font = new System.Drawing.Font(System.Drawing.SystemFonts.CaptionFont.FontFamily, 10.0f, System.Drawing.FontStyle.Bold);
			GalleryItemGroup group = null;
			SkinHelper.CreateGalleryItem += (s, e) =>
			{
				if (e.SkinName.Equals("WXI", StringComparison.OrdinalIgnoreCase))
				{
					e.GalleryItem.GalleryGroup.Items.Remove(e.GalleryItem);
					return;
				}

				if (e.GalleryItem.GalleryGroup.Caption.Equals("Standard Skins", StringComparison.OrdinalIgnoreCase))
					group = e.GalleryItem.GalleryGroup;

				if (!e.SkinName.Equals("Sage 2016", StringComparison.OrdinalIgnoreCase))
					return;

				var galleryItem = e.GalleryItem;
				if (group != null)
				{
					e.GalleryItem.GalleryGroup.Items.Remove(galleryItem);
					group.Items.Insert(2, galleryItem);
				}
				// The icon size follows the gallery's large-icon flag, and the hover image is the
				// largest version in both cases.
				galleryItem.Image = e.UseLargeIcons ? Properties.Resources.Sage2016x32 : Properties.Resources.Sage2016x16;
				galleryItem.HoverImage = Properties.Resources.Sage2016x64;
			};
			SkinHelper.InitSkinGallery(rgbiSkins, true);
			DevExpress.LookAndFeel.UserLookAndFeel.Default.SkinName = _state.SkinName;
			DevExpress.LookAndFeel.UserLookAndFeel.Default.StyleChanged += DefaultStyleChanged;
			ImageUtils.ImageSet = ImageUtils.ImageSetForSkin(_state.SkinName);
			FileUtils.Logger = _log;
			_webTaskMgr.SetCustomImages();
			// The group is renamed only after the gallery is built, because the handler finds it
			// by its original "Standard Skins" caption.
			if (group != null)
				group.Caption = "Standard Themes";

			//
			// Bind the State
			//

			cbSortModules.DataBindings.Add(nameof(BarCheckItem.Checked), _state, nameof(_state.AlphaSortModules), false, DataSourceUpdateMode.OnPropertyChanged);
			cbSortMenus.DataBindings.Add(nameof(BarCheckItem.Checked), _state, nameof(_state.AlphaSortMenus), false, DataSourceUpdateMode.OnPropertyChanged);
			cbSortTasks.DataBindings.Add(nameof(BarCheckItem.Checked), _state, nameof(_state.AlphaSortTasks), false, DataSourceUpdateMode.OnPropertyChanged);
			cbUseIEMode.DataBindings.Add(nameof(BarCheckItem.Checked), _state, nameof(_state.LegacyWeb), false, DataSourceUpdateMode.OnPropertyChanged);
			cbDefaultContextMenus.DataBindings.Add(nameof(BarCheckItem.Checked), _state, nameof(_state.EdgeDefaultContextMenus), false, DataSourceUpdateMode.OnPropertyChanged);
			// The context-menu option is enabled only when legacy web mode is off, and this
			// reflects LegacyWeb at construction time.
			cbDefaultContextMenus.Enabled = !_state.LegacyWeb;

			//
			// Provide our own mouse wheel exactly on the tabs
			//

			tabWeb.MouseWheel += TabWebMouseWheel;
		}

		public void SendApiToken(string token)
		{
			_log.Debug("SendApiToken");
			// An atom left over from an earlier token is deleted first, so the window property
			// refers to only one atom. Global atoms are 16-bit, hence the ushort cast.
			var h = NativeMethods.GetProp(Handle, "SpsApiToken");
			try
			{
				if (h != IntPtr.Zero)
					NativeMethods.GlobalDeleteAtom((ushort)h.ToInt32());
				h = new IntPtr(NativeMethods.GlobalAddAtom(token));
				NativeMethods.SetProp(Handle, "SpsApiToken", h);
			}
			finally
			{
				// Signalled in finally, so a waiter on the event is released even if the atom
				// calls throw.
				_spsWaitHandle.Set();
			}
		}

		/// <summary>
		/// Exits toolbar mode
		/// </summary>
		public void ExitToolBarMode()
		{
			// Does nothing unless the form is in toolbar mode.
			if (_state == null || !_state.ToolBarMode)
				return;

			WaitCursor.Show();

			NativeMethods.RECT bounds = default(NativeMethods.RECT), monitor = default(NativeMethods.RECT);
			try
			{
				// Clears the maximized-bounds limit before the restore command is sent.
				MaximizedBounds = new System.Drawing.Rectangle(0, 0, 0, 0);
				NativeMethods.SendMessage(Handle, NativeMethods.WM_SYSCOMMAND, new IntPtr(NativeMethods.SC_RESTORE), IntPtr.Zero);
				_toolBarHeight = 0;
				_state.ToolBarMode = false;
				toolBarItem.Down = false;
				// Saves the ribbon's toolbar-mode minimized state and switches back to the
				// normal-mode state, so each mode keeps its own setting.
				_state.ToolbarRibbonMinimized = ribbonControl.Minimized;
				ribbonControl.Minimized = _state.NormalRibbonMinimized;
				ribbonControl.Toolbar.ShowCustomizeItem = true;
				// If either native rectangle cannot be read, only the height is restored and the
				// position is left as is.
				if (!NativeMethods.GetWindowRect(Handle, ref bounds) || !NativeMethods.GetMonitorRect(Handle, ref monitor, true))
				{
					Height = _state.DetailState.RestoreBounds.Height;
					return;
				}

				// Keeps the top edge but clamps the bottom to the monitor. Example: top 900,
				// height 600, monitor bottom 1080 gives b 1500, clamped to 1080, so the new top is
				// 480. A height of 1200 would also be cut to 1080, giving a top of 0.
				var h = _state.DetailState.RestoreBounds.Height;
				var b = bounds.Top + h;
				if (b > monitor.Bottom)
				{
					b = monitor.Bottom;
					if (h >= monitor.Bottom)
						h = monitor.Bottom;
				}
				bounds.Bottom = b;
				bounds.Top = b - h;

				NativeMethods.SetWindowPos(Handle, IntPtr.Zero, bounds.Left, bounds.Top, bounds.Right - bounds.Left, h, NativeMethods.SWP_SHOWWINDOW);
			}
			finally
			{
				// Runs on the early return too, so the wait cursor is always hidden.
				WaitCursor.Hide();
			}
		}
		#endregion

		#region Properties and overrides

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
				components.Dispose();

			if (disposing && _watcher != null)
				_watcher.Dispose();

			if (disposing && _resetEvent != null)
				_resetEvent.Dispose();

			if (disposing && _spsWaitHandle != null)
				_spsWaitHandle.Dispose();

			base.Dispose(disposing);
		}

		public ILauncherElement CurrentModule
		{
			get
			{
				// Lazily picks the module with the lowest NaturalOrder and caches it. With no
				// modules it returns null and tries again on the next get.
				return _moduleElement ?? (_moduleElement = _moduleElements.OrderBy(e => e.NaturalOrder).FirstOrDefault());
			}
			set
			{
				// A null assignment is ignored, so the current module cannot be cleared once set.
				if (value == null)
					return;

				_moduleElement = value;
				NavTaskHelper.ModuleId = _moduleElement.TaskCommand;
				RibbonTaskHelper.ModuleId = _moduleElement.TaskCommand;
				statusModule.Caption = _moduleElement.Description;

				HighlightActiveModule();
			}
		}

		public string Company
		{
			get
			{
				return _company;
			}
			set
			{
				// The secondary company caption is refreshed only when no secondary company is
				// set, because SecondaryCompany then falls back to this value.
				statusCompany.Caption = _company = value;
				if (String.IsNullOrEmpty(_secondaryCompany))
					openAltItem.Caption = $"Secondary Company ({SecondaryCompanyCode})";
			}
		}

		public IntPtr WindowHandle => Handle;

		public string CompanyCode => CompanyUtils.CompanyCode(_company);

		public string SecondaryCompany
		{
			get
			{
				// Falls back to the primary company when no secondary company has been set.
				return _secondaryCompany ?? Company;
			}
			set
			{
				_secondaryCompany = value;
				openAltItem.Caption = $"Secondary Company ({SecondaryCompanyCode})";
			}
		}

		public string SecondaryCompanyCode => CompanyUtils.CompanyCode(SecondaryCompany);

		public string SystemDate
		{
			get
			{
				return _systemDate;
			}
			set
			{
				_systemDate = value;
				statusDate.Caption = value;
			}
		}

		public string UserDisplay
		{
			get
			{
				return !String.IsNullOrEmpty(_userDisplay) ? _userDisplay : "(No Users)";
			}
			set
			{
				var userDisplay = String.IsNullOrEmpty(value) ? "(No Users)" : value;
				// Empty input becomes "(No Users)", and a case-insensitive match with the current
				// value skips the caption update.
				if (userDisplay.Equals(_userDisplay, StringComparison.OrdinalIgnoreCase))
					return;
				statusUser.Caption = _userDisplay = userDisplay;
			}
		}

		public string UserId
		{
			get
			{
				return !String.IsNullOrEmpty(_userId) ? _userId : "(No Users)";
			}
			set
			{
				// The previous value tells a first assignment, which is still null, apart from a
				// later user switch.
				var current = _userId;
				var userId = String.IsNullOrEmpty(value) ? "(No Users)" : value;
				if (userId.Equals(_userId, StringComparison.OrdinalIgnoreCase))
					return;
				_userId = userId;
				// Only on a real switch after the form has loaded are user-based web tasks closed.
				// If no web tasks remain and no home page post is pending, the home page is
				// posted. The counter grows only when the post succeeds, which prevents duplicate
				// posts.
				if (!String.IsNullOrEmpty(current) && _loaded)
				{
					_log.Debug("CloseAllUserBased()");
					_webTaskMgr.CloseAllUserBased();
					if (_webTaskMgr.Count == 0 && _pageQueueCount == 0)
						_pageQueueCount += CommandHandler.PostInternal(new IntPtr(CommandMessageParams.HomePage), IntPtr.Zero) ? 1 : 0;
				}
			}
		}

		public string Password
		{
			get;
			set;
		}

		public string Title
		{
			get
			{
				return Text;
			}
			set
			{
				Text = value;
			}
		}

		public string CustomerId
		{
			get;
			set;
		}

		public string HelpFile
		{
			get
			{
				return _helpFile;
			}
			set
			{
				// Stored in lower case, and a null value throws here.
				_helpFile = value.ToLower();
			}
		}

		public string HelpPath
		{
			get
			{
				return _helpPath;
			}
			set
			{
				// Trailing backslashes are removed, so "C:\Help\\" becomes "C:\Help".
				_helpPath = value.TrimEnd('\\');
			}
		}

		public int TechId
		{
			get;
			set;
		}

		public string ServerPath
		{
			get
			{
				return _serverPath;
			}
			set
			{
				try
				{
					// Both separator kinds are trimmed. For an empty result, the parent of the
					// assembly folder is used if it ends in MAS90, for example ...\MAS90\Home
					// becomes ...\MAS90. Otherwise the path stays empty.
					_serverPath = value.TrimEnd(new[] { '\\', '/' });
					if (!String.IsNullOrEmpty(_serverPath))
						return;
					// If we don't have a path passed in create one based on our location
					var v = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
					if (Path.GetDirectoryName(v).EndsWith("MAS90"))
						_serverPath = Path.GetDirectoryName(v);
				}
				finally
				{
					// Make sure the watcher is recreated after the path is set
					if (_watcher != null)
					{
						_watcher.Dispose();
						_watcher = null;
					}
					try
					{
						if (!String.IsNullOrEmpty(_serverPath))
						{
							_watcher = new PublicFavoriteWatcher(_serverPath);
							_watcher.OnChanged += OnPublicFavoritesChanged;
							_watcher.StartWatching();
							_publicWriteable = _watcher.IsFolderWriteable;
						}
					}
					catch (Exception error)
					{
						// Failures are logged and swallowed, so _publicWriteable keeps its earlier
						// value.
						_log.Error("Failed to create the PublicFavoriteWatcher:", error);
					}
				}
			}
		}

		public string Version
		{
			get;
			set;
		}

		public bool ToolBarMode => _state?.ToolBarMode ?? false;

		public bool DashboardEnabled
		{
			get
			{
				return _dashboardEnabled;
			}
			set
			{
				// Unchanged values return early, so the ribbon and navigation links are walked
				// only on a real change.
				if (_dashboardEnabled == value)
					return;

				_dashboardEnabled = value;
				int id;
				foreach (var l in from RibbonPageGroup pageGroup in rpHome.Groups
								  from BarItemLink link in pageGroup.ItemLinks
								  where link.Item != null && link.Item.Tag != null
								  select link)
				{
					if (Int32.TryParse(((ILauncherElement)l.Item.Tag).Id, out id) && id == 214)
						l.Item.Enabled = _dashboardEnabled;
				}
				foreach (NavBarItemLink l in nbgWebLinks.ItemLinks)
				{
					if (l.Item != null && l.Item.Tag != null && Int32.TryParse(((ILauncherElement)l.Item.Tag).Id, out id) && id == 214)
						l.Item.Enabled = _dashboardEnabled;
				}
			}
		}

		#endregion

		#region ILauncher impl

		public ILog Logger => _log;

		public IWebConfig WebConfig => _webConfig;

		public IWebTaskManager WebManager => _webTaskMgr;

		public IHomePage HomePage => _homePage;

		public IUIState State => _state;

		#endregion
	}
}

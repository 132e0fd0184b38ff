/*
 * Dispatches command messages that reach the launcher's main form and applies each one to form
 * properties, the command handler, the BIE manager or the UI. HandleProvideX takes a numeric code
 * in WParam with either an integer or an atom-backed string in LParam, and HandleCopyData takes a
 * COPYDATASTRUCT whose bytes are read as ASCII text. Both set bits in _flags and then call
 * CheckLoaded, so load tracking builds up across separate messages. The UI handlers build the
 * ribbon context menu, adjust log4net settings and persist skin changes. ReloadFileSystem reloads
 * and sorts modules and then runs ReloadUiState, which SetDisabledTasks also calls to hide
 * disabled tasks and rebuild the menus.
 */
using System;
using System.IO;
using System.Text;
using System.Net.Sockets;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Globalization;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Threading.Tasks;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraBars.Ribbon.Gallery;
using DevExpress.XtraEditors;
using DevExpress.Utils;
using DevExpress.Utils.Taskbar;
using DevExpress.XtraBars.Docking2010;
using DevExpress.LookAndFeel;
using log4net;
using log4net.Appender;
using log4net.Repository.Hierarchy;
using Sage.Erp100.Common;
using Sage.Erp100.Common.Interfaces;
using Sage.Erp100.Launcher.Data;
using Sage.Erp100.Launcher.Data.Elements;
using Sage.Erp100.Launcher.Data.Interfaces;
using Sage.Erp100.Launcher.Properties;
using Sage.Erp100.Launcher.Bie;
using Sage.Erp100.Native;
using Sage.Erp100.Launcher.Command;
using Microsoft.Web.WebView2.WinForms;

namespace Sage.Erp100.Launcher
{
    public partial class MainForm : RibbonForm, ILauncher
    {
        #region Message Handling

        /// <summary>
        /// Some cases write a reply into m.Result, which is why the message is passed by reference;
        /// cases that do not set it leave Result as it arrived.
        /// </summary>
        private void HandleProvideX(ref Message m)
        {
            // The code is used only for the log line: it shows the readable name from
            // _messageValues when one is registered, and otherwise the number in invariant
            // culture.
            var code = m.WParam.ToInt32();
            var msg = string.Format("Message: {0} {1}",
                _messageValues.ContainsKey(code) ? _messageValues[code] : code.ToString(CultureInfo.InvariantCulture),
                m.LParam);
            _log.Debug(msg);

            switch (m.WParam.ToInt32())
            {
                // Close command received
                case CommandMessageParams.Quit:
                    // A nonzero LParam means a real close request. The same flag tells WatchDog
                    // that the close is expected, and only then does the close start.
                    _closeNotification = m.LParam != IntPtr.Zero;
                    WatchDog.ExpectedClose = _closeNotification;

                    // Do not block the UI.
                    if (_closeNotification)
                    {
                        // AsyncClose runs on a thread-pool thread, so this handler returns at once
                        // and the message loop keeps pumping.
                        Task.Run(() => AsyncClose());
                    }

                    break;
                // Company changed
                case CommandMessageParams.CoChange:
                    Company = NativeMethods.AtomToStr(m.LParam);
                    break;
                // Date changed
                case CommandMessageParams.DateChange:
                    SystemDate = NativeMethods.AtomToStr(m.LParam);
                    break;
                // UserDisplay changed
                case CommandMessageParams.UserChange:
                    UserDisplay = NativeMethods.AtomToStr(m.LParam);
                    break;
                // Server path changed
                case CommandMessageParams.ServerPath:
                    // The Server bit is one of the load flags that CheckLoaded tests; Terminal and
                    // User are set by their own messages, and these can arrive in any order.
                    _flags |= LoadFlags.Server;
                    ServerPath = NativeMethods.AtomToStr(m.LParam);
                    if (!_favoritesLoaded)
                    {
                        // Favorites are loaded on the first server-path message only. The finally
                        // block marks them loaded even when LoadFavorites or MirrorFavorites
                        // throws, so a failed load is not retried on later path changes.
                        try
                        {
                            LoadFavorites();
                            MirrorFavorites(false);
                        }
                        finally
                        {
                            _favoritesLoaded = true;
                        }
                    }
                    CheckLoaded();
                    break;
                // Help File Changed
                case CommandMessageParams.HelpFile:
                    HelpFile = NativeMethods.AtomToStr(m.LParam);
                    break;
                // Terminal id changed
                case CommandMessageParams.TechSupport:
                    _flags |= LoadFlags.Terminal;
                    TechId = m.LParam.ToInt32();
                    CheckLoaded();
                    break;
                // ModuleId changed
                case CommandMessageParams.SwitchModule:
                    // _ignoreModuleChange suppresses exactly one module switch and is then
                    // cleared, whether that message was ignored or applied.
                    if (!_ignoreModuleChange)
                    {
                        SetCurrentModule(m.LParam.ToInt32());
                    }

                    _ignoreModuleChange = false;
                    break;
                // Enable command received
                case CommandMessageParams.DisableWin:
                    // A nonzero LParam enables command handling; zero disables it.
                    var enable = m.LParam != IntPtr.Zero;
                    CommandHandler.Enabled = enable;
                    if (enable)
                    {
                        // Enabling releases anything waiting on _resetEvent; disabling instead
                        // shows a wait cursor for _state.EnableDelay.
                        _resetEvent.Set();
                    }
                    if (!enable)
                    {
                        WaitCursor.ShowTimed(this, _state.EnableDelay);
                    }
                    break;
                // UserId changed
                case CommandMessageParams.UserId:
                    _flags |= LoadFlags.User;
                    UserId = NativeMethods.AtomToStr(m.LParam);
                    CheckLoaded();
                    break;
                // Reload the file system
                case CommandMessageParams.Reload:
                    ReloadFileSystem();
                    break;
                // Execute a task
                case CommandMessageParams.Passthrough:
                case CommandMessageParams.Direct:
                    // Passthrough and Direct are handled the same way: LParam is taken as the task
                    // id.
                    CommandHandler.ExecuteTask(m.LParam.ToInt32());
                    break;
                // Execute file
                case CommandMessageParams.Execute:
                    NativeMethods.ShellExecute(IntPtr.Zero, null, NativeMethods.AtomToStr(m.LParam), null, null, 5);
                    break;
                // Application.Idle
                case CommandMessageParams.HomePage:
                    // _pageQueueCount counts queued page requests: it goes up when a PostInternal
                    // call succeeds and down when the matching message is handled here.
                    _pageQueueCount--;
                    CommandHandler.ExecutePage(_homePage.LocalUrl, false, null);
                    break;
                // Minimize
                case CommandMessageParams.Minimize:
                    WindowState = FormWindowState.Minimized;
                    break;
                // Web Execute
                case CommandMessageParams.LaunchUrl:
                    CommandHandler.ExecutePage(NativeMethods.AtomToStr(m.LParam), false, null);
                    break;
                // Dashboard Enabled
                case CommandMessageParams.MyBusiness:
                    DashboardEnabled = m.LParam != IntPtr.Zero;
                    break;
                // Public Modify
                case CommandMessageParams.PubModify:
                    _publicModify = m.LParam != IntPtr.Zero;
                    break;
                // SecondaryCompany
                case CommandMessageParams.CoChange2:
                    SecondaryCompany = NativeMethods.AtomToStr(m.LParam);
                    break;
                // Password
                case CommandMessageParams.Password:
                    Password = NativeMethods.AtomToStr(m.LParam);
                    break;
                // ProcessSageBieQueue
                case CommandMessageParams.QueueView:
                    // The BIE session is queued with the current user id, password and company;
                    // the exception queue is then run later through a posted internal request
                    // instead of inside this handler.
                    BieInstance.QueueSession(NativeMethods.AtomToStr(m.LParam),UserId, Password, Company);
                    CommandHandler.PostInternal(new IntPtr((int)ProvideXRequest.ExecuteExceptionQueue), IntPtr.Zero);
                    break;
                // CloseSageBieSession
                case CommandMessageParams.CleanupBie:
                    BieInstance.Cleanup();
                    break;
                // RunSageBieSession
                case CommandMessageParams.StartView:
                    Task.Run(() => StartBieSession());
                    break;
                // AdministratorMode
                case CommandMessageParams.BieAdmin:
                    // Any nonzero LParam turns admin mode on.
                    BieInstance.Admin = m.LParam == IntPtr.Zero ? false : true;
                    break;
                // Help path changed
                case CommandMessageParams.HelpPath:
                    HelpPath = NativeMethods.AtomToStr(m.LParam);
                    break;
                case CommandMessageParams.CustomerId:
                    CustomerId = NativeMethods.AtomToStr(m.LParam);
                    break;
                case CommandMessageParams.MasVersion:
                    Version = NativeMethods.AtomToStr(m.LParam);
                    break;
                // nav/url/html change
                case CommandMessageParams.LaunchEmbedded:
                    CommandHandler.ExecutePage(NativeMethods.AtomToStr(m.LParam), false, null);
                    break;
                // nav/url/html change
                case CommandMessageParams.LaunchSaved:
                    // Saved web addresses are combined with the home page into the list of pages
                    // to open.
                    var pages = ConfigureAddresses(_homePage, _state.WebAddresses);
                    _pageQueueCount--;
                    if (CommandHandler.ExecutePages(pages))
                    {
                        // The saved tab index is restored only when it falls inside the number of
                        // open tab pages; a negative or stale index leaves the selection as it is.
                        if (_state.WebAddressIndex >= 0 && _state.WebAddressIndex < tabWeb.TabPages.Count)
                        {
                            tabWeb.SelectedTabPageIndex = _state.WebAddressIndex;
                        }
                    }
                    else
                    {
                        _log.Debug("CommandHandler.ExecutePages(list) returned false, loading the HomePage directly.");
                        // If the saved pages could not be opened, an Idle request is posted, and
                        // the counter goes up only when the post succeeded. Handling that request
                        // brings the counter back down.
                        _pageQueueCount += CommandHandler.PostInternal(new IntPtr((int)ProvideXRequest.Idle), IntPtr.Zero) ? 1 : 0;
                    }

                    break;
                // Execute Task by Id
                case CommandMessageParams.DirectByName:
                    // FindTask returns 0 when no task matches the name; the caller then gets 0 in
                    // Result, and gets ProvideXRequest.Working once the task has started.
                    var taskid = FindTask(NativeMethods.AtomToStr(m.LParam));
                    if (taskid == 0)
                    {
                        m.Result = IntPtr.Zero;
                        break;
                    }
                    CommandHandler.ExecuteTask(taskid);
                    m.Result = new IntPtr((int)ProvideXRequest.Working);
                    break;
                // Screen Scale %
                case CommandMessageParams.SetScaling:
                    // The reply is derived from the stored scale: 8 plus 4 per step, so a Scale of
                    // 0 gives 8 and a Scale of 3 gives 20.
                    m.Result = new IntPtr(8 + (_state.Scale * 4));
                    break;
                // Launcher version
                case CommandMessageParams.LauncherVersion:
                    // The reply is a fixed value that does not depend on any state.
                    m.Result = new IntPtr(2016);
                    break;
                // Set Default Corporate Stylesheet / Set corporate skin
                case CommandMessageParams.IsSubscriptionLauncher:
                    m.Result = new IntPtr(1);
                    break;
                // SetNonSubscriptionSkin
                case CommandMessageParams.ResetTheme:
                    // The skin is forced to a fixed name before OnNonSubscription runs, and 1 is
                    // returned to acknowledge the change.
                    UserLookAndFeel.Default.SkinName = "Office 2013";
                    OnNonSubscription();
                    m.Result = new IntPtr(1);
                    break;
                // IsToolBarMode
                case CommandMessageParams.IsToolbar:
                    // Toolbar mode is reported as 1 whenever the toolbar height is nonzero, and as
                    // 0 otherwise.
                    m.Result = _toolBarHeight == 0 ? IntPtr.Zero : new IntPtr(1);
                    break;
                // ExitToolbarMode
                case CommandMessageParams.ExitToolbar:
                    // ExitToolBarMode is called only when the form is in toolbar mode, so a
                    // repeated message does nothing.
                    if (_toolBarHeight > 0)
                    {
                        ExitToolBarMode();
                    }
                    break;
                // GetScreenScalingSetting
                case CommandMessageParams.DpiChanged:
                    SetApplicationScale(_state.Scale);
                    break;
                // SetFocusWindowHandle
                case CommandMessageParams.SetFocus:
                    // LParam is passed through unchanged as the window handle to focus.
                    SetProvideXFocus(m.LParam);
                    break;
                // LoggingLevel
                case 301:
                    // The level is kept in _state before it is applied; SetLoggingLevel maps 0 to
                    // 2 onto Debug, Info and Warn, and any other value onto Error.
                    _state.LoggingLevel = m.LParam.ToInt32();
                    SetLoggingLevel(_state.LoggingLevel);
                    break;
                // SaveFavorites
                case 302:
                    SaveFavorites();
                    break;
                // LoadFavorites
                case 303:
                    // The favorites are loaded, the folder view is rebuilt from the root (null),
                    // and the ribbon copy is then mirrored, in that order.
                    LoadFavorites();
                    LoadFavoriteFolder(null);
                    MirrorFavorites(false);
                    break;
            }
        }

        /// <summary>
        /// Closes the ribbon popups, key tips, the navigation pane form and the web menus when a
        /// mouse button goes down inside the web tab's page area, where the form's own controls
        /// would not see the click.
        /// </summary>
        private void HandleParentNotify(Message m)
        {
            // The first point read from WParam carries the notification's message code in X, and
            // that code is checked against the mouse-down messages.
            var p = NativeMethods.GETPOINT(m.WParam);
            if (!NativeMethods.MOUSEDOWN_MESSAGES.Contains(p.X))
            {
                return;
            }

            // The page bounds are turned into screen coordinates and then moved by the form's
            // location, so they can be compared with the click point taken from LParam.
            var rect = tabWeb.RectangleToScreen(tabWeb.PageClientBounds);
            rect.X = rect.X - Location.X;
            rect.Y = rect.Y - Location.Y;
            p = NativeMethods.GETPOINT(m.LParam);
            if (!rect.Contains(p))
            {
                return;
            }

            Ribbon.Manager.ClosePopupForms();
            Ribbon.KeyTipManager.HideKeyTips();
            navMain?.NavPaneForm?.Close();
            pmWeb.Manager.CloseMenus();
        }

        private void HandleCopyData(ref Message m)
        {
            // The structure is read from the pointer in LParam. A zero dwData carries no command,
            // so the message is ignored.
            var data = (COPYDATASTRUCT) Marshal.PtrToStructure(m.LParam, typeof (COPYDATASTRUCT));
            if (data.dwData == IntPtr.Zero)
            {
                return;
            }

            string lpData;
            // Exactly cbData bytes are copied out and decoded as ASCII, and an empty payload
            // becomes an empty string. For example, cbData 5 with the bytes of "ABC01" gives
            // "ABC01".
            if (data.cbData > 0)
            {
                var bytes = new byte[data.cbData];
                Marshal.Copy(data.lpData, bytes, 0, data.cbData);
                lpData = Encoding.ASCII.GetString(bytes);
            }
            else
            {
                lpData = string.Empty;
            }

            // The payload text is logged next to the command name, or next to the number when no
            // name is registered.
            var code = data.dwData.ToInt32();
            var msg = string.Format("Message: {0} {1}",
                _messageValues.ContainsKey(code) ? _messageValues[code] : code.ToString(CultureInfo.InvariantCulture),
                lpData);
            _log.Debug(msg);

            switch (code)
            {
                // Company changed
                case CommandMessageParams.CoChange:
                    Company = lpData;
                    break;
                // 107=server path changed
                case CommandMessageParams.ServerPath:
                    // Unlike the atom path in HandleProvideX, this path only records the server
                    // path and checks the load state; it does not load favorites.
                    _flags |= LoadFlags.Server;
                    ServerPath = lpData;
                    CheckLoaded();
                    break;
                // 108=help file changed
                case CommandMessageParams.HelpFile:
                    HelpFile = lpData;
                    break;
                // 122=execute file
                case CommandMessageParams.Execute:
                    NativeMethods.ShellExecute(IntPtr.Zero, null, lpData, null, null, 5);
                    break;
                // 139=navigate to a url
                case CommandMessageParams.LaunchUrl:
                    CommandHandler.ExecutePage(lpData, false, null);
                    break;
                // 160=password
                case CommandMessageParams.Password:
                    Password = lpData;
                    break;
                // 161=Process Bie Exception Queue
                case CommandMessageParams.QueueView:
                    BieInstance.QueueSession(lpData, UserId, Password, Company);
                    CommandHandler.PostInternal(new IntPtr((int)ProvideXRequest.ExecuteExceptionQueue), IntPtr.Zero);
                    break;
                // 152=Secondary Company
                case CommandMessageParams.CoChange2:
                    SecondaryCompany = lpData;
                    break;
                // 166=help path changed
                case CommandMessageParams.HelpPath:
                    HelpPath = lpData;
                    break;
                // 191=SetDisabledTasks
                case CommandMessageParams.DisabledTasks:
                    // The disabled-task list is replaced and the UI is rebuilt first;
                    // ValidateCurrentModule then runs against the rebuilt menus.
                    SetDisabledTasks(lpData);
                    ValidateCurrentModule();
                    break;
                // SpsMerchantDashboard
                case CommandMessageParams.MerchantSubmission:
                    // The SPS wait handle is reset before the integration page opens, so anything
                    // waiting on it blocks until it is signalled again. lpData is passed to that
                    // page as its third argument.
                    _spsWaitHandle.Reset();
                    CommandHandler.ExecutePage(_webConfig.IntergationUrl("SpsMerchant"), false, lpData);
                    break;
                // SpsEcommerceDashboard
                case CommandMessageParams.PaymentDashboard:
                    _spsWaitHandle.Reset();
                    CommandHandler.ExecutePage(_webConfig.IntergationUrl("SpsDashboard"), false, lpData);
                    break;
                // intentionally ignored
                case CommandMessageParams.UserChange:
                case CommandMessageParams.DateChange: // date
                    break;
            }
        }
        #endregion

        #region Private Properties
        /// <summary>
        /// The BIE manager is created on first access and the same instance is reused after that.
        /// </summary>
        private BieManager BieInstance => _bieManager ?? (_bieManager = new BieManager(this));
        #endregion

        #region UI
        /// <summary>
        /// A plain tooltip string is turned into a SuperToolTip with that text as its title.
        /// Tooltips that already have a SuperTip, or whose text is blank, are left alone.
        /// </summary>
        private void OnToolTipBeforeShow(object sender, ToolTipControllerShowEventArgs e)
        {
            if (e.SuperTip == null && !string.IsNullOrWhiteSpace(e.ToolTip))
            {
                e.SuperTip = new SuperToolTip();
                var args = new SuperToolTipSetupArgs {Title = {Text = e.ToolTip}};
                e.SuperTip.Setup(args);
            }
        }

        /// <summary>
        /// Returns the first FileAppender attached to the root logger, or null when the root has
        /// none.
        /// </summary>
        private static FileAppender GetFileAppender()
        {
            foreach (var appender in ((Hierarchy)LogManager.GetRepository()).Root.Appenders)
            {
                if (appender is FileAppender)
                {
                    return (FileAppender)appender;
                }
            }
            return null;
        }

        /// <summary>
        /// Keeps the log file's name but moves it into the PathingUtils.User directory.
        /// ActivateOptions is needed for the appender to reopen at the new path; without an
        /// appender nothing changes.
        /// </summary>
        private static void SetLoggingLocation()
        {
            var fileAppender = GetFileAppender();
            if (fileAppender == null)
            {
                return;
            }
            var fileInfo = new FileInfo(fileAppender.File);
            fileAppender.File = Path.Combine(PathingUtils.User, fileInfo.Name);
            fileAppender.ActivateOptions();
        }

        /// <summary>
        /// Out-of-range values, negative ones included, fall into the default case and set Error.
        /// </summary>
        private static void SetLoggingLevel(int level)
        {
            switch (level)
            {
                case 0:
                    ((Hierarchy)LogManager.GetRepository()).Root.Level = log4net.Core.Level.Debug;
                    break;
                case 1:
                    ((Hierarchy)LogManager.GetRepository()).Root.Level = log4net.Core.Level.Info;
                    break;
                case 2:
                    ((Hierarchy)LogManager.GetRepository()).Root.Level = log4net.Core.Level.Warn;
                    break;
                default:
                    ((Hierarchy)LogManager.GetRepository()).Root.Level = log4net.Core.Level.Error;
                    break;
            }

            ((Hierarchy)LogManager.GetRepository()).RaiseConfigurationChanged(EventArgs.Empty);
        }

        /// <summary>
        /// Builds the ribbon customization menu for the clicked link by adding or reusing the Add,
        /// Open and Open With items, showing each one only when it applies, and remembering the
        /// clicked button item in _barLink.
        /// </summary>
        private void OnShowCustomizationMenu(object sender, RibbonCustomizationMenuEventArgs e)
        {
            _barLink = null;
            _popupLink = null;

            AddShowFavoriteToMenu(e.CustomizationMenu);

            // The menu's first built-in link is shown only when there is a clicked link whose item
            // has no Tag.
            e.CustomizationMenu.ItemLinks[0].Visible = e.Link != null && e.Link.Item.Tag == null;
            var element = e.Link?.Element();
            e.CustomizationMenu.MenuCaption = element?.Description ?? string.Empty;
            e.CustomizationMenu.ShowCaption = element != null;
            openItem.Enabled = element != null;

            // Slots 0, 1 and 2 hold the links for addItem, openItem and openWithItem. Links
            // already in the menu from an earlier opening are found here, so they are not inserted
            // a second time.
            var links = new BarItemLink[3];
            for (var i = 0; i < e.CustomizationMenu.ItemLinks.Count; i++)
            {
                var link = e.CustomizationMenu.ItemLinks[i];
                if (link.Item == addItem)
                {
                    links[0] = link;
                }

                if (link.Item == openItem)
                {
                    links[1] = link;
                }

                if (link.Item == openWithItem)
                {
                    links[2] = link;
                }
            }

            // A missing link is inserted at a fixed position (1, 2 or 3), and the Open and Open
            // With links start new groups.
            if (links[0] == null)
            {
                addItem.ImageIndex = ImageUtils.SmallImageIndex("favorite");
                links[0] = e.CustomizationMenu.ItemLinks.Insert(1, addItem);
            }

            if (links[1] == null)
            {
                links[1] = e.CustomizationMenu.ItemLinks.Insert(2, openItem);
                links[1].BeginGroup = true;
            }

            if (links[2] == null)
            {
                links[2] = e.CustomizationMenu.ItemLinks.Insert(3, openWithItem);
                links[2].BeginGroup = true;
            }

            // An element that is already a favorite on the Favorites page cannot be added again;
            // launch tasks, files and URLs can be added from any other place.
            var fav = ribbonControl.SelectedPage == rpFavorites && element is FavoriteElement;
            var canAdd = !fav && element != null && (element.ElementType == ElementType.LaunchTask || element.ElementType == ElementType.File || element.ElementType == ElementType.Url);
            var canOpen = element != null && (element.ElementType == ElementType.LaunchTask || element.ElementType == ElementType.File || element.ElementType == ElementType.Url);
            // Open With is offered only for launch tasks whose TaskCommand is exactly 10
            // characters long.
            var canOpenWith = element != null && element.ElementType == ElementType.LaunchTask && element.TaskCommand.Length == 10;

            links[0].Visible = canAdd;
            links[1].Visible = canOpen;
            links[2].Visible = canOpenWith;

            if (links[0].Visible)
            {
                addItem.Visibility = BarItemVisibility.Always;
            }

            if (links[1].Visible && element != null)
            {
                var imageIndex = ImageUtils.SmallImageIndex(element.ImageId);
                // A file with no known small image gets its shell image through a PidlObject. The
                // image is cached under the element's Id, and that Id becomes the element's
                // ImageId so later lookups find the cached copy.
                if (imageIndex < 0 && element.ElementType == ElementType.File)
                {
                    using (var pidlObject = new PidlObject(element.TaskCommand))
                    {
                        element.ImageId = element.Id;
                        var cachedImageIndex = ImageUtils.GetCached(element.Id, true);
                        imageIndex = cachedImageIndex < 0 ? ImageUtils.AddImage(pidlObject.Image, element.Id, true) : cachedImageIndex;
                    }
                }

                links[1].ImageIndex = imageIndex;
                // The index is set both on the link and on its image options, so either property
                // gives the same image.
                links[1].ImageOptions.ImageIndex = imageIndex;
                openItem.Visibility = BarItemVisibility.Always;
            }

            if (links[2].Visible)
            {
                openWithItem.Visibility = BarItemVisibility.Always;
            }

            // _barLink is set only when the clicked item is a BarButtonItem; for any other item,
            // or for no item, it stays null.
            _barLink = (e?.Link?.Item) as DevExpress.XtraBars.BarButtonItem;
        }
        /// <summary>
        /// Syncs the check marks of the three visibility toggles with their fields and adds the
        /// toggles to the menu only once, using the presence of showFavoriteItem to tell whether
        /// they are already there.
        /// </summary>
        private void AddShowFavoriteToMenu(PopupMenu popupMenu)
        {
            showFavoriteItem.Checked = _showFavorites;
            // The caption uses the configured name of the favorites group.
            showFavoriteItem.Caption = string.Format("Show {0} in the Ribbon", Settings.Default.FavoriteGroup);

            showWebContentItem.Checked = _showWebContent;
            showRecentItem.Checked = _showRecent;

            var index = -1;
            for (var i = 0; i < popupMenu.ItemLinks.Count; i++)
            {
                if (popupMenu.ItemLinks[i].Item != showFavoriteItem)
                {
                    continue;
                }
                index = i; 
                break;
            }

            if (index >= 0)
            {
                return;
            }
            // The first toggle starts a new group, which separates the three toggles from the menu
            // items above them.
            popupMenu.ItemLinks.Add(showFavoriteItem).BeginGroup = true;
            popupMenu.ItemLinks.Add(showWebContentItem);
            popupMenu.ItemLinks.Add(showRecentItem);
        }

        private void ShowFavoriteClick(object sender, ItemClickEventArgs e)
        {
            _showFavorites = !_showFavorites;
            // Toggling favorites mirrors them again so the ribbon shows or hides them according to
            // the new flag.
            MirrorFavorites(false);
        }

        /*
         *  Event fired when the Recent pane item count value changes.
         */
        private void OnRecentItemsChanged(object sender, System.EventArgs e)
        {
            // Reloads the recent list only when the edited count differs from the stored one, so
            // setting the same value again does no work.
            var value = Convert.ToInt32(recentItems.EditValue);
            if (_state.RecentItems == value)
            {
                return;
            }
            _state.RecentItems = value;
            LoadRecent();
        }
        private void ShowWebContentClick(object sender, ItemClickEventArgs e)
        {
            _showWebContent = !_showWebContent;
            rpWebContent.Visible = _showWebContent;
        }

        private void ShowRecentClick(object sender, ItemClickEventArgs e)
        {
            _showRecent = !_showRecent;
            rpRecent.Visible = _showRecent;
        }

        /// <summary>
        /// Reloads the module elements, sorts them as the state flags ask, rebuilds the UI state
        /// and then restores the current module. Both finally blocks run even when loading or
        /// sorting throws.
        /// </summary>
        private void ReloadFileSystem()
        {
            _log.Debug("ReloadFileSystem start.");
            try
            {
                // Most common operation is to reload when a company is closed.
                var lastId = CurrentModule?.Id;
                // The module list is cleared and refilled in place, so code holding a reference to
                // _moduleElements sees the new contents.
                _moduleElements.Clear();
                _moduleElements.AddRange(ModuleElement.LoadElements(_log));

                // Incase the current module cannot be found, set the first one.
                var module = _moduleElements.FirstOrDefault(e => string.Equals(e.Id, lastId, StringComparison.OrdinalIgnoreCase));
                // The previous module is matched by id ignoring case. If it is gone, the first
                // module is used; with no modules at all, module stays null.
                if (module == null && _moduleElements.Count > 0)
                {
                    module = _moduleElements[0];
                }

                try
                {
                    // Each flag sorts one level: modules, then their children (menus), then their
                    // grandchildren (tasks).
                    if (_state.AlphaSortModules)
                    {
                        ElementSorting.Sort(_moduleElements, ElementSortOrder.Alpha);
                    }

                    if (_state.AlphaSortMenus)
                    {
                        foreach (var menu in _moduleElements)
                        {
                            ElementSorting.Sort(menu.Children, ElementSortOrder.Alpha);
                        }
                    }

                    // Both paths call ReloadUiState before returning; they differ only in whether
                    // the tasks are sorted first.
                    if (!_state.AlphaSortTasks)
                    {
                        ReloadUiState();
                        return;
                    }

                    foreach (var menu in _moduleElements.SelectMany(element => element.Children))
                    {
                        ElementSorting.Sort(menu.Children, ElementSortOrder.Alpha);
                    }

                    ReloadUiState();
                    return;
                }
                finally
                {
                    // Assignment re-builds the task collections.
                    CurrentModule = module;
                }
            }
            finally
            {
                _log.Debug("ReloadFileSystem complete.");
            }
            
        }

        /*
         *  Calls methods which rely on data coming from the business and are not always required.
         */
        private void ReloadUiState()
        {
            // Builds one id-to-elements map over the file, button, link and module elements, hides
            // every element whose task is in the disabled list, and then always rebuilds the menus
            // and refreshes both task helpers.
            _log.Debug("ReloadUiState start.");
            try
            {
                try
                {
                    // Contains all current items, menus and tasks in one place.
                    var taskMap = ElementTaskDictionary.Create(null, _fileElements, true);
                    ElementTaskDictionary.Create(taskMap, _buttonElements, true);
                    ElementTaskDictionary.Create(taskMap, _linkElements, true);
                    ElementTaskDictionary.Create(taskMap, _moduleElements, true);

                    // With no disabled tasks, or no company set, nothing is hidden, but the
                    // finally block still rebuilds the menus.
                    if (_disabledTasks.Count == 0 || string.IsNullOrEmpty(_company))
                    {
                        return;
                    }

                    foreach (var item in _disabledTasks)
                    {
                        var task = item.Trim();
                        // Numeric entries of 4 to 9 characters are padded with zeros to 10
                        // characters to match the map keys; for example "12345" becomes
                        // "0000012345". Shorter or longer entries, and entries that are not
                        // numbers, are looked up as they are.
                        if (task.Length > 3 && task.Length < 10 && Int32.TryParse(task, out _))
                        {
                            task = task.PadLeft(10, '0');
                        }

                        if (!taskMap.TryGetValue(task, out var elements))
                        {
                            continue;
                        }

                        foreach (var element in elements)
                        {
                            // Every element registered under that key is hidden. This method only
                            // hides elements; it never makes one visible again.
                            element.Visible = false;
                        }
                    }
                }
                finally
                {
                    // These loaders run even when building the map or hiding elements throws, so
                    // the menus are always rebuilt from whatever state was reached.
                    LoadFileMenu();
                    LoadButtonBar();
                    LoadWebLinks();
                    LoadModuleMenu();
                    NavTaskHelper.Refresh();
                    RibbonTaskHelper.Refresh();
                }
            }
            finally
            {
                _log.Debug("ReloadUiState complete.");
            }
        }

        /*
         *  Configures the __Launcher menu visibility for specific tasks.
         */
        private void SetDisabledTasks(string data)
        {
            _log.Debug("SetDisabledTasks start.");
            try
            {
                // The data arrives as csv.
                var tasks = data.Split(new[] {','}, StringSplitOptions.RemoveEmptyEntries);
                // The list is replaced, not merged, so each message holds the complete set of
                // disabled tasks.
                _disabledTasks.Clear();
                _disabledTasks.AddRange(tasks);

                // Reload, but do not reload the file system.
                ReloadUiState();
            }
            finally
            {
                _log.Debug("SetDisabledTasks complete.");
            }
            
        }

        private void DefaultStyleChanged(object sender, EventArgs e)
        {
            // Nothing happens when the skin name matches the saved one, so repeated change events
            // for the same skin do no work.
            if (_state.SkinName.Equals(UserLookAndFeel.Default.SkinName))
            {
                return;
            }

            // In non-subscription mode the change is not kept; a request is posted to put back the
            // non-subscription skin, and the state is not saved.
            if (CommandHandler.NonSubscription)
            {
                CommandHandler.PostInternal(new IntPtr((int) ProvideXRequest.SetNonSubscriptionSkin), new IntPtr(0));
                return;
            }

            // The ribbon is re-measured before the toolbar-mode height is adjusted, because the
            // height depends on the new skin's metrics.
            ribbonControl.UpdateViewInfo();
            AdjustToolBarModeHeight();

            _state.SkinName = UserLookAndFeel.Default.SkinName;
            _state.Save();
            // The saved skin name picks the image set, and the web task manager then reapplies its
            // custom images.
            ImageUtils.ImageSet = ImageUtils.ImageSetForSkin(_state.SkinName);
            _webTaskMgr.SetCustomImages();

            _log.Info($"UI skin changed to {_state.SkinName}");
        }

        private void ChildPanelSizeChanged(object sender, EventArgs e)
        {
            // The navigator is inset 2 pixels on the left and right, 28 pixels at the top and 2 at
            // the bottom; for example a 400 by 300 client area gives bounds of 2, 28, 396, 270.
            navChild.SetBounds(2, 28, pnlChild.ClientSize.Width - 4, pnlChild.ClientSize.Height - 30);
        }

        private void ChangeModule(object sender, ItemClickEventArgs e)
        {
            // The dialog is opened on the current module id. In toolbar mode it keeps a manual
            // position instead of being centered over the form.
            using (var form = new ModuleForm(_moduleElements, NavTaskHelper.ModuleId))
            {
                form.StartPosition = _toolBarHeight == 0 ? FormStartPosition.CenterParent : FormStartPosition.Manual;

                if (form.ShowDialog(this) != DialogResult.OK)
                {
                    return;
                }
                // Only an OK result runs the selected element; cancelling leaves the module
                // unchanged.
                RoutedExecute(form.Selected, ExecuteFlags.None);
            }
        }

        private void StatusBarItemClick(object sender, ItemClickEventArgs e)
        {
            _log.Info($"StatusBarItemClick executed for task id {e.Item.Tag}");
            // A missing Tag runs task 0; any other Tag is converted to an integer, which throws if
            // the Tag is not numeric.
            CommandHandler.ExecuteTask(e.Item.Tag == null ? 0 : Convert.ToInt32(e.Item.Tag));
        }

        private void ChangeSecondaryCompany(object sender, ItemClickEventArgs e)
        {
            _log.Info("ChangeSecondaryCompany item clicked");
            // The secondary-company change is done by running a fixed task id.
            CommandHandler.ExecuteTask(219);
        }

        private void SearchTasksMouseEnter(object sender, EventArgs e)
        {
            // Repaints the search box when the pointer enters it.
            searchTasks.Invalidate();
        }
        #endregion
    }
}

/*
 * Keeps the Launcher form's ribbon, navigation pane and window size in step with its state, and
 * runs the form's load, show, close and teardown steps. MirrorFavorites rebuilds the favorites
 * ribbon page from _favoriteElements and records the items it adds to ribbonControl.Items in
 * _mirrorItems, so the next rebuild can remove them. Toolbar mode reshapes the ribbon, then
 * AdjustToolBarModeHeight sizes the window from the ribbon and status bar heights and caches the
 * result in _toolBarHeight. OnFormLoad binds the task helpers and CommandHandler to
 * _moduleElements before OnFormShow posts either a home page request or a launch of saved pages.
 * OnFormClosing hands the close to an attached external application, and OnFormClosed releases
 * native resources once, saving _state last.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Net;
using System.Threading.Tasks;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.Utils.Localization;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraBars.Ribbon.ViewInfo;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraNavBar;
using NavPaneState = DevExpress.XtraNavBar.NavPaneState;
using DevExpress.XtraTab;
using DevExpress.XtraTab.ViewInfo;
using log4net;
using Sage.Erp100.Common;
using Sage.Erp100.Common.Interfaces;
using DevExpress.LookAndFeel;
using Sage.Erp100.Launcher.Command;
using Sage.Erp100.Launcher.Data;
using Sage.Erp100.Launcher.Data.Elements;
using Sage.Erp100.Launcher.Data.Interfaces;
using Sage.Erp100.Launcher.State;
using Sage.Erp100.Native;

namespace Sage.Erp100.Launcher
{
    /// <summary>
    /// Provides the Launcher application user interface.
    /// </summary>
    public partial class MainForm : RibbonForm, ILauncher
    {
        // Transfer current favorites element selections to mirror elements in floating ribbon/toolbar.
        private void MirrorFavorites(bool modified)
        {
            // The page is rebuilt from scratch on each call: old links lose their handlers, groups
            // are cleared and earlier mirror items are removed before anything is added. A
            // separator only starts a new group. For example, elements [A, Separator, B, C] give
            // two groups, [A] and [B, C], and two separators in a row give only one break.
            _log.Debug("MirrorFavorites start.");

            try
            {
                UpdateFavoriteState();

                // Public favorites are saved only when all four conditions hold. If a watcher
                // exists, the save is passed to _watcher.Update as a callback instead of being run
                // directly.
                if (modified && IsPublicFavoriteFolder(_favoriteElement) && _publicModify && _publicWriteable)
                {
                    if (_watcher != null)
                    {
                        _watcher.Update(SavePublicFavorites);
                    }
                    else
                    {
                        SavePublicFavorites();
                    }
                }

                rpFavorites.Text = Properties.Settings.Default.FavoriteGroup;

                foreach (RibbonPageGroup group in rpFavorites.Groups)
                {
                    // Sub-item links are skipped here, so only the top-level button items built at
                    // the end of this method lose BarItemInvoke. Their handler is attached again
                    // on every rebuild, so without this step each click would invoke repeatedly.
                    foreach (BarItemLink link in group.ItemLinks.Cast<BarItemLink>().Where(link => !(link is BarSubItemLink)))
                    {
                        link.Item.ItemClick -= BarItemInvoke;
                    }

                    group.ItemLinks.Clear();
                }

                rpFavorites.Groups.Clear();
                // The page is shown only when the navigation bar's favorites group has links and
                // _showFavorites is set. When it is hidden, the cleanup above still runs and the
                // method returns with no mirror items left.
                rpFavorites.Visible = nbgFavorites.ItemLinks.Count > 0 && _showFavorites;

                foreach (BarItem item in _mirrorItems)
                {
                    ribbonControl.Items.Remove(item);
                }

                _mirrorItems.Clear();

                if (!rpFavorites.Visible)
                {
                    return;
                }

                // An index of -1 means no group exists yet, so the first real element creates one
                // even when no separator comes before it. A leading separator therefore does not
                // add an empty group.
                int index = -1;
                bool newGroup = false;

                foreach (ILauncherElement element in _favoriteElements)
                {
                    if (element == null)
                    {
                        continue;
                    }

                    if (element.ElementType == ElementType.Separator)
                    {
                        newGroup = true;
                        continue;
                    }

                    if (index < 0 || newGroup)
                    {
                        newGroup = false;

                        index = rpFavorites.Groups.Add(new RibbonPageGroup
                        {
                            ShowCaptionButton = false,
                            AllowMinimize = false,
                            AllowTextClipping = true
                        });
                    }

                    // A sub-item becomes a large drop-down that nests at most two levels: its
                    // children, and the children of any child that is itself a sub-item.
                    if (element.ElementType == ElementType.SubItem)
                    {
                        BarSubItem sub = element.AttachUi(new BarSubItem());
                        bool subSeparator = false;
                        bool wasFirst = true;

                        sub.RibbonStyle = RibbonItemStyles.Large;
                        sub.SuperTip = ToolTipHelper.CreateToolTip(element);

                        foreach (ILauncherElement child in element.Children)
                        {
                            // A separator that is the first child is dropped instead of marking a
                            // group, so the menu never opens with a divider. For example, children
                            // [Separator, X, Separator, Y] give X, then Y with BeginGroup set.
                            bool ignoreFirstPublicFolder = child.ElementType == ElementType.Separator && wasFirst;
                            wasFirst = false;

                            if (ignoreFirstPublicFolder)
                            {
                                continue;
                            }

                            if (child.ElementType == ElementType.Separator)
                            {
                                subSeparator = true;
                                continue;
                            }

                            if (child.ElementType == ElementType.SubItem)
                            {
                                BarSubItem subChild = child.AttachUi(new BarSubItem());
                                BarItemLink subLink;

                                if (child.ElementType == ElementType.SubItem)
                                {
                                    bool childSeparator = false;
                                    bool foldersFirst = true;

                                    foreach (ILauncherElement folderChild in child.Children)
                                    {
                                        // Entries with the Id "PublicFavorites" are left out of
                                        // the nested menu. Because foldersFirst is only cleared
                                        // after this check, a separator right after a skipped
                                        // leading PublicFavorites entry is still treated as the
                                        // first entry and dropped.
                                        if (folderChild.Id.Equals("PublicFavorites"))
                                        {
                                            continue;
                                        }

                                        bool isFirst = folderChild.ElementType == ElementType.Separator && foldersFirst;
                                        foldersFirst = false;

                                        if (isFirst)
                                        {
                                            continue;
                                        }

                                        if (folderChild.ElementType == ElementType.Separator)
                                        {
                                            childSeparator = true;
                                            continue;
                                        }

                                        BarButtonItem childItem = folderChild.AttachUi(new BarButtonItem());
                                        BarItemLink link;

                                        // Id-list entries take their icon from a PidlObject built
                                        // from TaskCommand. The image cache is keyed by the
                                        // element Id: a negative GetCached result means the image
                                        // is not cached yet, so it is added and the new index is
                                        // used. ImageId is set to the same key.
                                        if (folderChild.ElementType == ElementType.IdList)
                                        {
                                            using (PidlObject pidlObject = new PidlObject(folderChild.TaskCommand))
                                            {
                                                folderChild.ImageId = folderChild.Id;
                                                int iconId = ImageUtils.GetCached(folderChild.Id, true);
                                                childItem.ImageIndex = iconId < 0 
                                                    ? ImageUtils.AddImage(pidlObject.Image, folderChild.Id, true) 
                                                    : iconId;
                                            }
                                        }

                                        if (folderChild is FavoriteElement childFavorite)
                                        {
                                            childItem.SuperTip = ToolTipHelper.CreateToolTip(childFavorite);
                                        }

                                        childItem.ItemClick += BarItemInvoke;
                                        link = subChild.AddItem(childItem);

                                        // The pending separator flag applies only to the next item
                                        // added, so it is reset after every item.
                                        if (childSeparator)
                                        {
                                            link.BeginGroup = true;
                                        }

                                        childSeparator = false;

                                        // Nested items are registered with the ribbon and tracked
                                        // in _mirrorItems, because the next rebuild removes
                                        // exactly the items listed there.
                                        ribbonControl.Items.Add(childItem);
                                        _mirrorItems.Add(childItem);
                                    }

                                    if (child is FavoriteElement favorite)
                                    {
                                        subChild.SuperTip = ToolTipHelper.CreateToolTip(favorite);
                                    }

                                    subChild.ItemClick += BarItemInvoke;
                                    subLink = sub.AddItem(subChild);

                                    if (subSeparator)
                                    {
                                        subLink.BeginGroup = true;
                                    }

                                    subSeparator = false;

                                    ribbonControl.Items.Add(subChild);
                                    _mirrorItems.Add(subChild);
                                }

                                // Skips the plain-button path below, since the nested sub-item has
                                // already been added.
                                continue;
                            }

                            BarButtonItem item = child.AttachUi(new BarButtonItem());
                            BarItemLink itemLink;
                            if (child.ElementType == ElementType.IdList)
                            {
                                using (PidlObject pidlObject = new PidlObject(child.TaskCommand))
                                {
                                    child.ImageId = child.Id;
                                    int iconId = ImageUtils.GetCached(child.Id, true);
                                    item.ImageIndex = iconId < 0 
                                        ? ImageUtils.AddImage(pidlObject.Image, child.Id, true) 
                                        : iconId;
                                }
                            }

                            if (child is FavoriteElement itemFavorite)
                            {
                                item.SuperTip = ToolTipHelper.CreateToolTip(itemFavorite);
                            }

                            item.ItemClick += BarItemInvoke;
                            itemLink = sub.AddItem(item);

                            if (subSeparator)
                            {
                                itemLink.BeginGroup = true;
                            }

                            subSeparator = false;

                            ribbonControl.Items.Add(item);
                            _mirrorItems.Add(item);
                        }

                        // The whole drop-down goes into the current group as one link.
                        rpFavorites.Groups[index].ItemLinks.Add(sub);
                        continue;
                    }

                    // A plain element becomes a small button with text, linked straight into the
                    // current group. It is not tracked in _mirrorItems; its handler is detached by
                    // the group-link loop on the next rebuild.
                    BarButtonItem elementItem = element.AttachUi(new BarButtonItem());

                    if (element is FavoriteElement elementFavorite)
                    {
                        elementItem.SuperTip = ToolTipHelper.CreateToolTip(elementFavorite);
                    }

                    elementItem.RibbonStyle = RibbonItemStyles.SmallWithText;
                    elementItem.ItemClick += BarItemInvoke;
                    rpFavorites.Groups[index].ItemLinks.Add(elementItem);
                }
            }
            catch (Exception e)
            {
                // Errors are logged and swallowed, so a failure midway leaves the page with
                // whatever groups were built up to that point.
                _log.Error("Exception raised during MirrorFavorites.", e);
            }
            finally
            {
                _log.Debug("MirrorFavorites complete.");
            }
        }

        /// <summary>
        /// Resolves a task to its numeric id by searching leaves two levels below each module
        /// (module, then branch, then leaf). A name with exactly three parts, such as
        /// "AR;Main;Customer", must match the module, branch and leaf descriptions, ignoring case.
        /// Any other input, including "a;b", is matched whole against every leaf description. The
        /// first match wins, and its TaskCommand is parsed as an int. The result is 0 for empty
        /// input, for no match, or when the command is not numeric.
        /// </summary>
        private int FindTask(string taskName)
        {
            if (string.IsNullOrEmpty(taskName))
            {
                return 0;
            }

            string[] names = taskName.Split(';');
            bool byPath = names.Length == 3;
            string name = byPath ? names[2] : taskName;

            foreach (ILauncherElement module in _moduleElements)
            {
                if (!byPath || module.Description.Equals(names[0], StringComparison.OrdinalIgnoreCase))
                {
                    foreach (ILauncherElement branch in module.Children)
                    {
                        if (!byPath || branch.Description.Equals(names[1], StringComparison.OrdinalIgnoreCase))
                        {
                            foreach (ILauncherElement leaf in branch.Children)
                            {
                                if (leaf.Description.Equals(name, StringComparison.OrdinalIgnoreCase))
                                {
                                    return int.TryParse(leaf.TaskCommand, out var taskId) ? taskId : 0;
                                }
                            }
                        }
                    }
                }
            }

            return 0;
        }

        private void TabCloseButtonClick(object sender, EventArgs e)
        {
            // Only close-button arguments carry the page, so other event arguments are ignored.
            if (e is ClosePageButtonEventArgs args)
            {
                _webTaskMgr.Close(args.Page);
            }
        }

        private void OnNavPaneOptionsReset(object sender, NavPaneOptionsResetEventArgs e)
        {
            // A reset puts all three groups back on the pane and expands the pane.
            nbgWebLinks.NavigationPaneVisible = true;
            nbgModules.NavigationPaneVisible = true;
            nbgFavorites.NavigationPaneVisible = true;
            navMain.OptionsNavPane.NavPaneState = NavPaneState.Expanded;
            navMain.NavigationPaneMaxVisibleGroups = -1;
        }

        private void OnNavPaneOptionsCanEditGroupFont(object sender, NavPaneOptionsCanEditGroupFontEventArgs e)
        {
            // Stops group fonts from being edited in the options dialog.
            e.Result = false;
        }

        private void OnNavPaneItemPopup(object sender, EventArgs e)
        {
            // The check marks are set from the pane's current state each time the menu opens, so
            // they match even when the state was changed some other way.
            normalItem.Down = navMain.OptionsNavPane.NavPaneState == NavPaneState.Expanded;
            minimizedItem.Down = navMain.OptionsNavPane.NavPaneState == NavPaneState.Collapsed;
        }

        private void OnOptionsItemClick(object sender, ItemClickEventArgs e)
        {
            // Without a subscription, the non-subscription handling runs instead of opening the
            // dialog. The same guard appears in the pane-state handlers below.
            if (CommandHandler.NonSubscription)
            {
                OnNonSubscription();
                return;
            }

            PaneCustomizationHelper helper = new PaneCustomizationHelper();

            using (NavPaneOptionsForm form = new NavPaneOptionsForm(navMain, helper))
            {
                form.Location = new Point(0, 0);
                // A zero _toolBarHeight means the window has not been sized for toolbar mode, so
                // the dialog centres on the form. Otherwise it centres on the screen, because the
                // toolbar-mode window is only a short strip.
                form.StartPosition = _toolBarHeight == 0 ? FormStartPosition.CenterParent : FormStartPosition.CenterScreen;

                if (form.ShowDialog(this) == DialogResult.OK)
                {
                    // The customization is applied only when the dialog is confirmed.
                    helper.Customize(navMain, form.CustomizationInfo);
                }
            }
        }

        private void OnNormalItemClick(object sender, ItemClickEventArgs e)
        {
            if (CommandHandler.NonSubscription)
            {
                OnNonSubscription();
                return;
            }

            navMain.OptionsNavPane.NavPaneState = NavPaneState.Expanded;
        }

        private void OnMinimizedItemClick(object sender, ItemClickEventArgs e)
        {
            if (CommandHandler.NonSubscription)
            {
                OnNonSubscription();
                return;
            }

            navMain.OptionsNavPane.NavPaneState = NavPaneState.Collapsed;
        }

        private void OnToolBarItemClick(object sender, EventArgs e)
        {
            // The button's Down state has already been toggled by the click. Entering toolbar mode
            // this way saves the normal-mode layout first.
            if (toolBarItem.Down)
            {
                EnterToolBarMode(true);
            }
            else
            {
                ExitToolBarMode();
            }
        }

        /// <summary>
        /// The window is restored first so that it is no longer maximized. When saveState is set,
        /// the normal-mode detail layout and the ribbon's minimized flag are stored before the
        /// toolbar settings overwrite the ribbon.
        /// </summary>
        private void EnterToolBarMode(bool saveState = false)
        {
            // Send a WM_SYSCOMMAND message with the SC_RESTORE command to un-maximize and restore the window to its original size.

            NativeMethods.SendMessage(Handle, NativeConstants.WM_SYSCOMMAND, (IntPtr)NativeConstants.SC_RESTORE, IntPtr.Zero);

            if (saveState)
            {
                _state.DetailState.Save(this);
                _state.NormalRibbonMinimized = ribbonControl.Minimized;
            }

            try
            {
                // Layout is suspended while several ribbon properties change. The finally block
                // resumes layout and rebuilds the view info even if a setter throws, so the ribbon
                // height read by AdjustToolBarModeHeight is current.
                ribbonControl.SuspendLayout();

                try
                {
                    toolBarItem.Down = true;
                    ribbonControl.Minimized = _state.ToolbarRibbonMinimized;
                    ribbonControl.ToolbarLocation = RibbonQuickAccessToolbarLocation.Above;
                    ribbonControl.Toolbar.ShowCustomizeItem = false;
                }
                finally
                {
                    ribbonControl.ResumeLayout(true);
                    ribbonControl.UpdateViewInfo();
                }

                // ToolBarMode is set only after the ribbon changes succeed.
                // AdjustToolBarModeHeight returns early unless ToolBarMode is true, so after a
                // failed setup the final adjustment does nothing.
                _state.ToolBarMode = true;
            }
            finally
            {
                // Adjust the form height after the UI control layout is complete.

                AdjustToolBarModeHeight();
            }
        }

        private void OnRibbonExpandCollapse(object sender, EventArgs e)
        {
            // A zero _toolBarHeight means toolbar sizing has never run, so expanding or collapsing
            // the ribbon in normal mode does not resize the window.
            if (_toolBarHeight == 0)
            {
                return;
            }

            ribbonControl.UpdateViewInfo();
            AdjustToolBarModeHeight();
        }

        private void AdjustToolBarModeHeight()
        {
            if (_state == null || !_state.ToolBarMode)
            {
                return;
            }

            // For example, a 120-pixel ribbon with a visible 24-pixel status bar gives 148. An
            // unchanged height returns early, which avoids a needless SetWindowPos.
            int height = ribbonControl.Height + 4 + (_state.StatusBar ? statusBar.Height : 0);

            if (height == _toolBarHeight)
            {
                return;
            }

            _toolBarHeight = height;

            // Maximizing in toolbar mode then fills only a strip of that height across the top of
            // the primary screen.
            MaximizedBounds = new Rectangle(0, 0, Screen.PrimaryScreen.Bounds.Width, _toolBarHeight);

            // The window keeps its width and position, z-order and activation, and its height
            // becomes the computed height plus 10 (158 in the example above). SWP_FRAMECHANGED
            // makes the frame be recalculated.
            NativeMethods.SetWindowPos(Handle,
                IntPtr.Zero,
                0,
                0,
                Width, _toolBarHeight + 10,
                NativeConstants.SWP_FRAMECHANGED |
                NativeConstants.SWP_NOZORDER |
                NativeConstants.SWP_NOACTIVATE |
                NativeConstants.SWP_NOMOVE);
        }

        private void OnStatusBarItemClick(object sender, EventArgs e)
        {
            if (CommandHandler.NonSubscription)
            {
                // Without a subscription, the status bar setting and its button are forced on
                // before the non-subscription handling runs. statusBar.Visible is not changed on
                // this path.
                _state.StatusBar = statusBarItem.Down = true;
                AdjustToolBarModeHeight();

                OnNonSubscription();
                return;
            }

            // The button state is copied to both the status bar and the saved state. The window
            // height is then adjusted, because the status bar counts toward the toolbar-mode
            // height.
            _state.StatusBar = statusBar.Visible = statusBarItem.Down;
            AdjustToolBarModeHeight();
        }

        // Makes sure that the list of WebAddresses persisted in state does not contains any weird home page address, such as 
        // the old welcome.html page.
        // Also ensures that the current home page is included in the list.
        //     
        // Returns the possibly-modified list of WebAddresses.
        //
        private List<string> ConfigureAddresses(IHomePage homePage, List<string> addresses)
        {
            if (addresses == null)
            {
                throw new ArgumentNullException("addresses");
            }

            if (homePage == null)
            {
                return addresses;
            }

            // Addresses are URL-decoded before checks, and the decoded form is what is returned.
            // For example, [welcome.html, A, B] with index 2 drops welcome.html and lowers the
            // index to 1. The home page is then inserted at the front, so the result is [home, A,
            // B] with index 2, still pointing at B. With a null homePage, the list and index are
            // left as they are.
            List<string> result = new List<string>();
            int selected = _state.WebAddressIndex;
            bool foundHome = false;

            for (int i = 0; i < addresses.Count; i++)
            {
                string address = WebUtility.UrlDecode(addresses[i]);

                if (homePage.IsHomePage(address))
                {
                    foundHome = true;
                }
                else if (address.StartsWith(Uri.UriSchemeFile, StringComparison.OrdinalIgnoreCase) &&
                         address.EndsWith("launcher/html/welcome.html", StringComparison.OrdinalIgnoreCase))
                {
                    // drop home page welcome.html
                    // if it is beyond index is not changed
                    // if at index or before the index is decremented
                    // (the intent is to persist the same page (at least if only one is persisted))
                    //
                    if (i > selected || selected <= 0)
                    {
                        continue;
                    }

                    selected--;
                    continue;
                }

                result.Add(address);
            }

            // Every home page match is kept, so duplicates remain. The home page is inserted only
            // when none was found, and the index moves up to keep pointing at the same page.
            if (!foundHome)
            {
                _log.Debug("HomePage not found in persisted addresses.");
                result.Insert(0, homePage.LocalUrl);
                selected++;
            }

            _state.WebAddressIndex = selected;

            return result;
        }

        private void TabWebMouseWheel(object sender, MouseEventArgs e)
        {
            // Scrolling up selects the previous tab and scrolling down the next one. The selection
            // stops at the first and last tabs and does not wrap.
            if (e.Delta > 0 && tabWeb.SelectedTabPageIndex > 0)
            {
                tabWeb.SelectedTabPageIndex--;
            }
            else if (e.Delta < 0 && tabWeb.SelectedTabPageIndex < tabWeb.TabPages.Count - 1)
            {
                tabWeb.SelectedTabPageIndex++;
            }
        }

        private void OnFormShow(object sender, EventArgs e)
        {
            // With no saved addresses the home page is requested; otherwise the saved pages are
            // relaunched. _pageQueueCount grows only when the post succeeds.
            if (_state.WebAddresses == null || _state.WebAddresses.Count == 0)
            {
                _log.Debug("WebAddresses for launcher state is empty.");
                _pageQueueCount += CommandHandler.PostInternal(
                    new IntPtr(CommandMessageParams.HomePage),
                    IntPtr.Zero) ? 1 : 0;
            }
            else
            {
                _pageQueueCount += CommandHandler.PostInternal(
                    new IntPtr(CommandMessageParams.LaunchSaved),
                    IntPtr.Zero) ? 1 : 0;
            }
        }

        private void OnFormLoad(object sender, EventArgs e)
        {
            int time = Environment.TickCount;

            WaitCursor.Show();

            try
            {
                // Metadata and UI are loaded before the helpers that receive _moduleElements are
                // bound.
                LoadMetadataAndUi();

                Localizer.Active = new AppLocalizer();

                ribbonControl.Manager.ShowScreenTipsInMenus = true;

                // The form stores its own handle under "LauncherHandle". OnFormClosed removes it.
                NativeMethods.SetProp(Handle, "LauncherHandle", Handle);
                _log.DebugFormat("Metadata load time: {0}ms", Environment.TickCount - time);

                NavTaskHelper.Bind(ribbonControl, navChild, searchTasks, _moduleElements);
                // Elements executed from either the navigation search or the ribbon modules page
                // go through RoutedExecute.
                NavTaskHelper.OnExecuteItem += (o, element) => RoutedExecute(element);

                RibbonTaskHelper.Bind(rpModules, _moduleElements);
                RibbonTaskHelper.OnExecuteItem += (o, element) => RoutedExecute(element);

                CommandHandler.Bind(this, _webTaskMgr, _moduleElements);
                CommandHandler.OnModuleChanged += CommandHandlerOnModuleChanged;

                if (CommandHandler.NonSubscription)
                {
                    UpdateSubscriptionState();
                }

                time = Environment.TickCount;
                // Blocks until the home page check finishes; the time it took is logged.
                _homePage.WaitFor();
                _log.DebugFormat("Homepage online check: {0}ms", Environment.TickCount - time);

                // This only has an effect when the loaded state is in toolbar mode.
                AdjustToolBarModeHeight();
            }
            finally
            {
                // The wait cursor is hidden even if loading throws.
                WaitCursor.Hide();
            }
        }

        private void OnFormClosing(object sender, FormClosingEventArgs e)
        {
            _log.Info(
                $"Launcher request for close ({e.CloseReason}): external handle {(CommandHandler.IsWindowValid ? "is" : "is not")} valid.");

            //
            // if the launcher is attached to an external application, defer the close operation so that
            // the external application has a chance to confirm close first; the _closeNotification flag
            // bypasses the logic here and skips cancellation.
            //

            if (!CommandHandler.IsWindowValid || _closeNotification)
            {
                return;
            }

            //
            // indicate that the Launcher is expected to close and therefore this
            // is not a user or launcher initialized abort.
            //

            WatchDog.ExpectedClose = true;

            // The Quit request goes to the external application and this close is cancelled. A
            // later close goes through once the external window is no longer valid or
            // _closeNotification is set.
            CommandHandler.PostExternal(
                new IntPtr(CommandMessageParams.Quit),
                IntPtr.Zero,
                false);

            e.Cancel = true;
        }

        private void StartBieSession()
        {
            // BieManager.StartSession does not have to be run in the main thread; it is here to handle the value
            // of Application.OleRequired and make the call on the main thread consistently.

            Application.OleRequired();

            // OleRequired runs on the calling thread. StartSession is queued to the form's message
            // loop, so it runs after the current handler returns.
            BeginInvoke(
                new MethodInvoker(() => BieInstance.StartSession()));
        }

        private void AsyncClose()
        {
            // because we are already in the context of an InvokeRequired block and are still processing
            // protocol events, calling Close synchronously here could cause any number of re-entrancy problems.
            // safer to close asynchronously.

            BeginInvoke(new MethodInvoker(Close));
        }

        private void OnFormClosed(object sender, FormClosedEventArgs e)
        {
            // _closed makes the teardown run only once, even if this handler is entered again.
            if (_closed)
            {
                return;
            }

            _closed = true;

            try
            {
                // The watchdog is cancelled and state is captured while the window is still shown;
                // the window is then hidden and repainted before web tasks shut down.
                _publicFavoriteElement = null;
                WatchDog.Cancel();
                CaptureState();
                Visible = false;
                Update();
                _webTaskMgr.Shutdown();

                // SPS (Spawn Print Server) API token cleanup.
                // Make sure to not leave the OLE Atom handle lying around in the Session Atom table.

                IntPtr spsToken = NativeMethods.GetProp(Handle, "SpsApiToken");

                // The atom is deleted only when a token was stored, and the properties are removed
                // after that.
                if (spsToken != IntPtr.Zero)
                {
                    NativeMethods.GlobalDeleteAtom((ushort)spsToken);
                }

                NativeMethods.RemoveUserEnvValue("PVXFONTPOINT");
                NativeMethods.RemoveProp(Handle, "LauncherHandle");
                NativeMethods.RemoveProp(Handle, "SpsApiToken");

                // Ensure that any synchronous utilities, such as the spawn-print server, that are launched from the client are
                // closed by checking for a NativeEvent and setting it. 

                if (_spsWaitHandle != null)
                {
                    // Each resource is disposed and then set to null, so a later pass skips it.
                    _spsWaitHandle.Dispose();
                    _spsWaitHandle = null;
                }

                if (_bieManager != null)
                {
                    _bieManager.Dispose();
                    _bieManager = null;
                }
            }
            catch (Exception ex)
            {
                _log.Error("Error during OnFormClosed.", ex);
            }
            finally
            {
                // State is saved in finally, so it is written even when teardown throws. If the
                // exception came before CaptureState finished, the saved state lacks the latest
                // capture.
                _state.Save();

                _log.Info("Launcher closed.");

                _closed = true;
            }
        }
    }
}

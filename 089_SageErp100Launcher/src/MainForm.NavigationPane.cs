/*
 * Builds and handles the right-click menus for the web tab strip and the navigation pane, and
 * creates new favorites entries. The web-tab menu path runs through WebOnBeforePopup, which
 * hit-tests the tab strip and stores the clicked page in each menu item's Tag for the click
 * handlers to read back. The nav-pane menu path runs through OnNavMouseUp, which records the
 * clicked link in _popupLink, sets the visibility of each menu item, and shows pmMain. The item
 * handlers then resolve their target through GetLinkContext. Executed elements go through
 * RoutedExecute, which also records them in _recentElements. Favorites are added at the popup
 * link's index, or at the end of the favorites group when no link was hit, and every add finishes
 * with MirrorFavorites(true).
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Web;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.Utils.Menu;
using DevExpress.Utils.ToastNotifications;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraNavBar;
using DevExpress.XtraNavBar.Forms;
using DevExpress.XtraNavBar.ViewInfo;
using DevExpress.XtraTab;
using DevExpress.XtraTab.ViewInfo;
using log4net;
using Microsoft.Web.WebView2.Core;
using Newtonsoft.Json;
using Sage.Erp100.Common;
using Sage.Erp100.Common.Interfaces;
using Sage.Erp100.DragDrop;
using Sage.Erp100.Launcher.Bie;
using Sage.Erp100.Launcher.Data;
using Sage.Erp100.Launcher.Data.Elements;
using Sage.Erp100.Launcher.Data.Interfaces;
using Sage.Erp100.Launcher.Properties;
using Sage.Erp100.Launcher.State;
using Sage.Erp100.Launcher.Command;
using Size = System.Drawing.Size;

namespace Sage.Erp100.Launcher
{
    public partial class MainForm: RibbonForm, ILauncher
    {
        /*****************************************************************************/
        #region Navigation pane events

        /*****************************************************************************/
        private void WebOnBeforePopup(object sender, CancelEventArgs e)
        {
            // The popup event carries no location, so the cursor is converted to tab-control
            // coordinates and hit-tested to find the page under the pointer.
            var pt = tabWeb.PointToClient(Cursor.Position);
            var hitInfo = tabWeb.CalcHitInfo(pt);
            // A right-click outside any tab header, such as on the empty strip area, cancels the
            // popup, so no menu appears.
            if (hitInfo.Page == null)
            {
                e.Cancel = true;
                return;
            }

            var hPage = hitInfo.Page;
            IWebTask wt;
            // Item states are derived from the web task kept in the page's Tag.
            if (hPage != null && (wt = hPage.Tag as IWebTask) != null)
            {
                // A lone page cannot be closed. With one page, both Close and Close Others are
                // disabled; with two pages, both are enabled.
                var canClose = hPage.TabControl.TabPages.Count > 1;
                closeTabItem.Enabled = canClose;
                closeTabItem.ImageIndex = ImageUtils.SmallImageIndex("closetab");

                closeOtherTabItem.Enabled = canClose;

                // The external browser is offered only for a non-empty address that _webConfig
                // does not treat as user-based, and never for merchant pages.
                openBrowserItem.Enabled = !_webConfig.IsUserBased(wt.Address) &&
                                          !string.IsNullOrEmpty(wt.Address) &&
                                          !wt.IsMerchantPage;
                openBrowserItem.ImageIndex = ImageUtils.SmallImageIndex("openwindow");
                // The reload-in-IE item is hidden for legacy and merchant pages.
                runInIE.Visibility = wt.IsLegacy || wt.IsMerchantPage
                                         ? BarItemVisibility.Never
                                         : BarItemVisibility.Always;
            }

            // The chained assignment gives all four menu items the same hit page, which their
            // click handlers read back to know which tab was right-clicked.
            openBrowserItem.Tag = closeOtherTabItem.Tag = closeTabItem.Tag = runInIE.Tag = hitInfo.Page;
        }

        /*****************************************************************************/
        private void ReloadInIEClick(object sender, ItemClickEventArgs e)
        {
            // Both the page and its task are re-checked, because the Tag may hold something else.
            // The reload is delegated to the task's own manager with the flag true.
            if (!(runInIE.Tag is XtraTabPage hitPage)) return;
            if (!(hitPage.Tag is IWebTask wt) || string.IsNullOrEmpty(wt.Address)) return;
            wt.Manager.Reload(wt, true);
        }

        /*****************************************************************************/
        private void OpenBrowserItemClick(object sender, ItemClickEventArgs e)
        {
            // Nothing is launched when the Tag is not a tab page, when the page has no web task,
            // or when the address is empty.
            if (!(openBrowserItem.Tag is XtraTabPage hitPage)) return;
            if (!(hitPage.Tag is IWebTask wt) || string.IsNullOrEmpty(wt.Address)) return;
            WebTask.LaunchExternal(wt.Address);
        }

        /*****************************************************************************/
        private void CloseTabClick(object sender, ItemClickEventArgs e)
        {
            // Closing goes through _webTaskMgr rather than removing the page directly, so the
            // manager handles the page.
            if (!(closeTabItem.Tag is XtraTabPage hitPage)) return;
            _webTaskMgr.Close(hitPage);
        }

        /*****************************************************************************/
        private void CloseOtherTabsClick(object sender, ItemClickEventArgs e)
        {
            // Every page except the right-clicked one is closed through the manager.
            if (!(closeOtherTabItem.Tag is XtraTabPage hitPage)) return;
            _webTaskMgr.CloseAllExcept(hitPage);
        }

        /*****************************************************************************/
        private static bool CanEditItem(ILauncherElement element)
        {
            // Only user-defined elements are editable. Web shortcuts always qualify, Windows
            // shortcuts qualify only when their PIDL yields a non-empty Location, and every other
            // type is refused.
            if (element == null || !element.IsUserDefined) return false;
            if (element.ElementType == ElementType.WebShortcut)
            {
                return true;
            }
            if (element.ElementType == ElementType.WindowsShortcut)
            {
                // The PidlObject is created from the task command and disposed as soon as its
                // Location has been read.
                using (var po = new PidlObject(element.TaskCommand))
                {
                    return !string.IsNullOrEmpty(po.Location);
                }
            }
            return false;
        }

        /*****************************************************************************/
        private bool CanModifyItem(ILauncherElement element)
        {
            // At the top level (no folder open), a null element, meaning the background, may be
            // modified; otherwise the element's CanModify decides. Inside a non-public folder
            // everything is allowed. Inside the public folder both _publicModify and
            // _publicWriteable are required, plus CanModify for an element.
            if (_favoriteElement == null) return (element == null || element.CanModify);
            if (!IsPublicFavoriteFolder(_favoriteElement)) return true;
            if (element == null) return (_publicModify && _publicWriteable);
            return element.CanModify && _publicModify && _publicWriteable;
        }

        /*****************************************************************************/
        private void OnNavPaneMinimizedGroupFormShowing(object sender, NavPaneMinimizedGroupFormShowingEventArgs e)
        {
            // In non-subscription mode the minimized group popup is closed at once and
            // OnNonSubscription runs instead.
            if (CommandHandler.NonSubscription)
            {
                e.NavPaneForm.Close();
                OnNonSubscription();
                return;
            }
            // The right-click handler is attached for the popup's lifetime and detached on Closed,
            // so it is not left hooked to a closed form.
            e.NavPaneForm.MouseUp += OnNavMouseUp;
            e.NavPaneForm.Closed += (o, args) => { e.NavPaneForm.MouseUp -= OnNavMouseUp; };
        }

        /*****************************************************************************/
        private void OnNavMouseUp(object sender, MouseEventArgs e)
        {
            // Both context fields are cleared on every mouse-up, so a target from an earlier click
            // cannot reach the menu handlers through GetLinkContext.
            _barLink = null;
            _popupLink = null;
            if (e.Button != MouseButtons.Right) return;
            // The handler serves both the NavBarControl and the NavPaneForm shown while the pane
            // is minimized, and it ignores any other sender.
            var nav = sender as NavBarControl;
            var navForm = sender as NavPaneForm;
            if (nav == null && navForm == null) return;

            // People can right-click on emptiness too.
            bool webLink;
            // For the popup form the hit test goes through NavPaneFormHitInfo, and a miss leaves
            // _popupLink null.
            if (nav == null)
            {
                nav = navForm.NavBar;
                var hit = new NavPaneFormHitInfo(navForm);
                hit.CalcHitInfo(e.Location);
                _popupLink = hit.Link;
                webLink = hit.Link?.Group == nbgWebLinks;
            }
            else
            {
                var hInfo = nav.CalcHitInfo(e.Location);
                // On the nav bar only hits inside a link count. An empty-area click proceeds only
                // inside the favorites or web-links group; any other group gets no menu.
                _popupLink = (hInfo.InLink) ? hInfo.Link : null;
                webLink = hInfo.Group == nbgWebLinks;
                if (_popupLink == null)
                {
                    if (!hInfo.InGroup) return;
                    if (hInfo.Group != nbgFavorites && hInfo.Group != nbgWebLinks) return;
                }
            }
            var inLink = _popupLink != null;
            var isSeparator = inLink && _popupLink.Item is NavBarSeparatorItem;
            // A link inside the favorites group still counts as background, so folder-level
            // actions such as add and delete apply to it as well.
            var inBackground = !webLink && (!inLink || _popupLink.Group == nbgFavorites);
            var includeWeb = (_popupLink != null && _popupLink.Group == nbgWebLinks) || webLink;

            // An element is resolved only when the item's Tag is set; background clicks leave it
            // null.
            var element = (_popupLink != null && _popupLink.Item.Tag != null) ? _popupLink.Element() : null;
            // Links whose Tag is the favorites group object itself get no menu.
            var isHistory = _popupLink != null && _popupLink.Item.Tag != null && _popupLink.Item.Tag.Equals(nbgFavorites);
            // Open With applies only to module links whose TaskCommand is exactly 10 characters
            // long.
            var hasModuleLink = !isHistory && (element != null && element.ElementType == ElementType.ModuleLink && element.TaskCommand.Length == 10);
            var noMenu = (_popupLink != null && !_popupLink.Item.Enabled);

            var isFolder = element != null && (element.IsUserDefined || inBackground);
            var canModify = CanModifyItem(element);
            // Disabled items and the links above get no menu. A separator gets one only when it
            // lies in the favorites background.
            if (noMenu || isHistory || (isSeparator && !inBackground)) return;
            // Editing web content is offered only for web links, and never in non-subscription
            // mode.
            editWebContent.Visibility = CommandHandler.NonSubscription ?
                BarItemVisibility.Never : includeWeb ? BarItemVisibility.Always : BarItemVisibility.Never;

            openItem.Visibility = (inLink && !isSeparator) ? BarItemVisibility.Always : BarItemVisibility.Never;
            openItem.Enabled = (inLink && !isSeparator);
            // The Open item reuses the link's own icon, and -1 leaves it without an image.
            openItem.ImageIndex = (inLink && !isSeparator && _popupLink != null)
                                      ? _popupLink.Item.SmallImageIndex
                                      : -1;

            /* Editable elements */
            editContent.Visibility = (canModify && CanEditItem(element)) ? BarItemVisibility.Always : BarItemVisibility.Never;

            openWithItem.Visibility = (element != null && hasModuleLink) ? BarItemVisibility.Always : BarItemVisibility.Never;

            // Add to favorites is offered only for links outside the favorites background, for
            // example a link in another group.
            addItem.Visibility = (inLink && !inBackground) ? BarItemVisibility.Always : BarItemVisibility.Never;
            addItem.ImageIndex = ImageUtils.SmallImageIndex("favorite");

            // The add separator, folder, shortcut and link items share this visibility: favorites
            // background, modifiable, and not in the minimized popup form.
            addSeparatorItem.Visibility = (inBackground && canModify && navForm == null) ? BarItemVisibility.Always : BarItemVisibility.Never;
            addSeparatorItem.ImageIndex = ImageUtils.SmallImageIndex("separator");

            addFolderItem.Visibility = addSeparatorItem.Visibility;
            addFolderItem.ImageIndex = ImageUtils.SmallImageIndex("folder");

            addShortcutItem.Visibility = addSeparatorItem.Visibility;
            addLinkItem.Visibility = addSeparatorItem.Visibility;
            // New folders may be created only at the top level or inside the folder with Id
            // "PublicFavorites".
            addFolderItem.Enabled = _favoriteElement == null || _favoriteElement.Id.Equals("PublicFavorites");

            deleteItem.Visibility = ((isFolder || inBackground) && canModify)
                ? BarItemVisibility.Always
                : BarItemVisibility.Never;
            // A click on empty favorites space has no element, so isFolder is false and the
            // caption becomes "Delete All". A favorites link has an element and shows "Delete".
            deleteItem.Caption = isFolder ? "Delete" : "Delete All";
            renameItem.Visibility = deleteItem.Visibility;
            // Rename needs a single modifiable, non-separator element and is disabled in the
            // minimized popup form.
            renameItem.Enabled = isFolder && canModify && !isSeparator && navForm == null;

            var caption =
                webLink
                    ? nbgWebLinks.Caption
                    : nbgFavorites.Caption;
            // The menu title is the link's caption, or else the caption of the group that was
            // clicked.
            pmMain.MenuCaption = (_popupLink != null) ? _popupLink.Caption : caption;
            pmMain.ShowCaption = true;
            // The point is converted to the screen from whichever control received the click, so
            // the menu opens at the cursor.
            var popupControl =
                        (navForm == null) ?
                        nav.PointToScreen(e.Location) :
                        navForm.PointToScreen(e.Location);
            pmMain.ShowPopup(popupControl);
        }

        /*****************************************************************************/
        private ILauncherElement GetLinkContext()
        {
            // The nav-pane link takes priority, and _barLink is used only when no pane link was
            // recorded.
            if (_popupLink == null)
            {
                if (_barLink == null) return null;
                return _barLink.Element();
            }
            if (_popupLink.Item == null) return null;
            return _popupLink.Element();
        }

        /*****************************************************************************/
        private void OpenLinkItem(ExecuteFlags flags = ExecuteFlags.None)
        {
            var element = GetLinkContext();
            // The minimized pane popup is hidden before anything opens, even when no element is
            // found.
            if (navMain.NavPaneForm != null) navMain.NavPaneForm.Hide();

            if (element == null) return;
            // A favorite folder is loaded into the pane instead of being executed.
            if (element.ElementType == ElementType.FavoriteGroup)
            {
                LoadFavoriteFolder(element);
                return;
            }
            // For modules, NavTaskHelper.ModuleId is set before execution.
            if (element.ElementType == ElementType.Module)
                NavTaskHelper.ModuleId = element.TaskCommand;
            RoutedExecute(element, flags);
        }

        /*****************************************************************************/
        private void AddToRecent(ILauncherElement element)
        {
            ILauncherElement matchElement = null;
            // Only module links, web shortcuts and Windows shortcuts are recorded; all other types
            // return unchanged.
            if (element.ElementType != ElementType.ModuleLink &&
                element.ElementType != ElementType.WebShortcut &&
                element.ElementType != ElementType.WindowsShortcut) return;
            // Windows shortcuts are matched by target rather than Id: their Location, or their
            // Description when Location is blank, compared case-insensitively.
            if (element.ElementType == ElementType.WindowsShortcut)
            {
                string matchStr = string.Empty;
                using (var pidl = new PidlObject(element.TaskCommand))
                {
                    matchStr = pidl.Location;
                    if (string.IsNullOrWhiteSpace(matchStr))
                    {
                        matchStr = pidl.Description;
                    }
                }
                foreach (var li in _recentElements)
                {
                    if (li.ElementType == ElementType.WindowsShortcut)
                    {
                        using (var pidl = new PidlObject(li.TaskCommand))
                        {
                            var str = pidl.Location;
                            if (string.IsNullOrWhiteSpace(str))
                            {
                                str = pidl.Description;
                            }
                            if (matchStr.Equals(str, StringComparison.OrdinalIgnoreCase))
                            {
                                matchElement = li;
                                break;
                            }
                        }
                    }
                }
            }
            else
            {
                // Other types are matched by Id.
                matchElement = _recentElements.FirstOrDefault(e => e.Id.Equals(element.Id));
            }
            // A separate RecentElement copy is stored, ampersand characters are stripped from its
            // description, and CanModify is set to false so recent entries cannot be edited.
            var recentElement = new RecentElement();
            recentElement.CopyFrom(element);
            recentElement.Description = recentElement?.Description?.Replace("&", string.Empty) ?? string.Empty;
            recentElement.CanModify = false;
            // An existing match is removed before inserting at the front, so the entry moves to
            // the top. For example, running B with recent list [A, B, C] gives [B, A, C].
            if (matchElement != null) _recentElements.Remove(matchElement);
            _recentElements.Insert(0, recentElement);
            LoadRecent();
        }

        /*****************************************************************************/
        private void RoutedExecute(ILauncherElement taskElement,
                                   ExecuteFlags flags = ExecuteFlags.None)
        {
            // A null element returns here, so it never reaches AddToRecent. Errors while reading
            // the element are logged and execution continues.
            try
            {
                if (taskElement == null) return;
                // _ignoreModuleChange is set for user-defined elements and for elements whose
                // ImageId is "x".
                _ignoreModuleChange = taskElement.IsUserDefined ||
                    (!string.IsNullOrEmpty(taskElement.ImageId) && taskElement.ImageId.Equals("x"));
                    
            }
            catch (Exception e)
            {
                _log.Error(e);
            }
            
            // The element is recorded in recent even before _ready, but it is executed only once
            // _ready is true.
            AddToRecent(taskElement);
            if (_ready)
                CommandHandler.Execute(taskElement, flags);
        }

        /*****************************************************************************/
        private void EditItemClick(object sender, ItemClickEventArgs e)
        {
            var element = GetLinkContext();
            if (element == null) return;

            // A web shortcut is edited in its dialog, and the UI is refreshed only when the dialog
            // reports OK and Modified.
            if (element.ElementType == ElementType.WebShortcut)
            {
                using (var dialog = new LinkForm(element))
                {
                    if (dialog.ShowDialog() != DialogResult.OK) return;
                    if (!dialog.Modified) return;
                    if (!(_popupLink?.Item is NavBarItem navItem)) return;

                    element.TipContent = "Link to address " + element.TaskCommand;
                    element.AttachUi(navItem);
                    navItem.SuperTip = ToolTipHelper.CreateToolTip(element);
                    // Edits in the favorites group are mirrored; edits in the web-links group
                    // reload that group.
                    if (_popupLink.Group.Equals(nbgFavorites))
                    {
                        MirrorFavorites(true);
                    }
                    else
                    {
                        LoadWebLinks();
                    }
                }
            }
            else if (element.ElementType == ElementType.WindowsShortcut)
            {
                using (var dialog = new ShortcutForm(element))
                {
                    if (dialog.ShowDialog() != DialogResult.OK) return;
                    if (!(_popupLink?.Item is NavBarItem navItem)) return;
                    // dialog.Element is disposed when the block ends.
                    using (var lnk = dialog.Element)
                    {
                        // When the target changes, the Id and ImageId are regenerated from the new
                        // command string, and the new image is registered under that Id. The
                        // Description and TipContent are refreshed regardless.
                        if (!string.Equals(element.TaskCommand, lnk.ToString()))
                        {
                            element.TaskCommand = lnk.ToString();
                            element.Id = BaseElement.StringToGuid(element.TaskCommand).ToString("N");
                            element.ImageId = element.Id;
                            navItem.SmallImageIndex = ImageUtils.AddImage(lnk.Image, element.Id, true);
                        }
                        element.Description = dialog.Title;
                        element.TipContent = lnk.Location;
                        element.AttachUi(navItem);
                        navItem.SuperTip = ToolTipHelper.CreateToolTip(element);
                    }
                    MirrorFavorites(true);
                }
            }
        }

        /*****************************************************************************/
        private void OpenItemClick(object sender, ItemClickEventArgs e)
        {
            // Plain open with no execute flags.
            OpenLinkItem();
        }

        /*****************************************************************************/
        private void OpenAltItemClick(object sender, ItemClickEventArgs e)
        {
            // Opens with DoNotReplace.
            OpenLinkItem(ExecuteFlags.DoNotReplace);
        }

        /*****************************************************************************/
        private void OpenNewAltItemClick(object sender, ItemClickEventArgs e)
        {
            // Opens with ForceNewInstance.
            OpenLinkItem(ExecuteFlags.ForceNewInstance);
        }

        /*****************************************************************************/
        #endregion

        /*****************************************************************************/
        #region Navigation pane elements

        /*****************************************************************************/
        private IList<ILauncherElement> GetFavoriteFolder()
        {
            // Returns the top-level favorites list, or the open folder's Children, which is
            // created empty on first use.
            return _favoriteElement == null ? 
                _favoriteElements : 
                _favoriteElement.Children ?? (_favoriteElement.Children = new List<ILauncherElement>());
        }

        /*****************************************************************************/
        private void AddFolderItemClick(object sender, ItemClickEventArgs e)
        {
            // The new folder becomes a child of the currently open folder, or is top-level when
            // _favoriteElement is null.
            var folderElement = new FavoriteElement
            {
                Id = Guid.NewGuid().ToString("N"),
                Description = "New Folder",
                ElementType = ElementType.FavoriteGroup,
                ImageId = "folder",
                Parent = _favoriteElement,
                IsUserDefined = true
            };
            // Each new folder starts with one FavoriteBlank child, which cannot be modified.
            folderElement.Children.Add(new FavoriteElement
                                       {
                                           Id = Guid.NewGuid().ToString("N"),
                                           ElementType = ElementType.FavoriteBlank,
                                           CanModify = false,
                                           IsUserDefined = false
                                       });

            var navItem = folderElement.AttachUi(new NavBarItem());
            var elements = GetFavoriteFolder();
            navItem.SuperTip = ToolTipHelper.CreateToolTip(folderElement);
            navItem.LinkClicked += NavItemInvoke;
            NavBarItemLink addedLink = null;
            try
            {
                // With no link under the cursor, the folder goes at the end of the favorites
                // group. The favorites group is activated and expanded first, except in the
                // minimized popup.
                if (_popupLink == null)
                {
                    if (navMain.ActiveGroup != nbgFavorites &&
                        navMain.NavPaneForm == null)
                    {
                        navMain.ActiveGroup = nbgFavorites;
                        nbgFavorites.Expanded = true;
                    }
                    addedLink = nbgFavorites.ItemLinks.Add(navItem);
                    elements.Add(folderElement);
                    return;
                }

                /* Need to pull our existing elements list, and then fix the index to account for blank. */
                var finalIndex = _popupLink.Index();
                addedLink = navMain.ActiveGroup.ItemLinks.Insert(finalIndex, navItem) as NavBarItemLink;

                if (finalIndex >= elements.Count)
                {
                    elements.Add(folderElement);
                    return;
                }

                elements.Insert(_popupLink.Index(), folderElement);
            }
            finally
            {
                // The finally block runs on every return path, so favorites are always mirrored.
                // The new link then becomes _popupLink and rename starts on it at once.
                MirrorFavorites(true);
                if (addedLink != null)
                {
                    _popupLink = addedLink;
                    RenameItemClick(sender, e);
                }
            }
        }

        /*****************************************************************************/
        private void AddLinkItemClick(object sender, ItemClickEventArgs e)
        {
            using (var dialog = new LinkForm(null))
            {
                // The dialog is centered on the parent when _toolBarHeight is 0, and on the screen
                // otherwise.
                dialog.StartPosition = _toolBarHeight == 0 ? FormStartPosition.CenterParent : FormStartPosition.CenterScreen;
                if (dialog.ShowDialog(this) != DialogResult.OK) return;

                var element = dialog.Element;
                if (element == null) return;
                element.TipContent = "Link to address " + element.TaskCommand;
                // The dialog's element is copied into a FavoriteElement before it is attached to
                // the new nav item.
                var favElement = new FavoriteElement();
                favElement.CopyFrom(element);

                var navItem = favElement.AttachUi(new NavBarItem());
                navItem.SuperTip = ToolTipHelper.CreateToolTip(favElement);
                navItem.LinkClicked += NavItemInvoke;
                try
                {
                    // Unlike a folder, only the nav bar links change here; no element list is
                    // edited before MirrorFavorites(true).
                    if (_popupLink == null)
                    {
                        if (navMain.ActiveGroup != nbgFavorites &&
                            navMain.NavPaneForm == null)
                        {
                            navMain.ActiveGroup = nbgFavorites;
                            nbgFavorites.Expanded = true;
                        }
                        nbgFavorites.ItemLinks.Add(navItem);
                        return;
                    }

                    /* Need to pull our existing elements list, and then fix the index to account for blank. */
                    navMain.ActiveGroup.ItemLinks.Insert(_popupLink.Index(), navItem);
                    return;
                }
                finally
                {
                    MirrorFavorites(true);
                }
            }
        }

        /*****************************************************************************/
        private void AddShortcutItemClick(object sender, ItemClickEventArgs e)
        {
            using (var dialog = new ShortcutForm())
            {
                dialog.StartPosition = _toolBarHeight == 0 ? FormStartPosition.CenterParent : FormStartPosition.CenterScreen;
                if (dialog.ShowDialog(this) != DialogResult.OK) return;
                var element = dialog.Element;
                if (element == null) return;

                var favElement = new FavoriteElement
                {
                    Description = dialog.Title,
                    ElementType = ElementType.WindowsShortcut,
                    TaskCommand = element.ToString(),
                    TipContent = element.Location,
                    IsUserDefined = true
                };
                // The Id is derived from the command string, so a shortcut to the same target gets
                // the same Id. Its image is registered under that Id.
                favElement.Id = BaseElement.StringToGuid(favElement.TaskCommand).ToString("N");
                favElement.ImageId = favElement.Id;

                var navItem = new NavBarItem(favElement.Description);
                navItem.SmallImageIndex = ImageUtils.AddImage(element.Image, favElement.Id, true);
                navItem.SuperTip = ToolTipHelper.CreateToolTip(favElement);
                // The Tag is assigned directly here, not through AttachUi.
                navItem.Tag = favElement;
                navItem.LinkClicked += NavItemInvoke;
                try
                {
                    if (_popupLink == null)
                    {
                        if (navMain.ActiveGroup != nbgFavorites &&
                            navMain.NavPaneForm == null)
                        {
                            navMain.ActiveGroup = nbgFavorites;
                            nbgFavorites.Expanded = true;
                        }
                        // Placement matches the other add handlers: the end of favorites when no
                        // link was hit, otherwise the popup link's index.
                        nbgFavorites.ItemLinks.Add(navItem);
                        return;
                    }

                    /* Need to pull our existing elements list, and then fix the index to account for blank. */
                    navMain.ActiveGroup.ItemLinks.Insert(_popupLink.Index(), navItem);
                    return;
                }
                finally
                {
                    // Favorites are mirrored on every exit after a shortcut is accepted.
                    MirrorFavorites(true);
                }
            }
        }
        #endregion
    }
}

/*
 * Handles the favorites navigation group, mouse input in the child task pane, and saving and
 * restoring the window layout. The add, delete and rename handlers act on `_popupLink` (the
 * right-clicked navigation link) or `_barLink`, and a null `_popupLink` means the command applies
 * to the group as a whole. Favorite changes end with `MirrorFavorites(true)`, except web-link
 * deletion, which rebuilds the web links instead. `CaptureState` copies ribbon, toolbar, splitter,
 * navigation pane and group settings into `_state`, then saves favorites, recent items and user
 * links. `LoadMetadataAndUi` builds the menus and navigation groups first and then calls
 * `ApplyState`, keeping the form hidden with layout suspended until both finish.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraNavBar;
using NavPaneState = DevExpress.XtraNavBar.NavPaneState;
using Sage.Erp100.Common;
using Sage.Erp100.Common.Interfaces;
using Sage.Erp100.DragDrop;
using Sage.Erp100.Launcher.Command;
using Sage.Erp100.Launcher.Data;
using Sage.Erp100.Launcher.Data.Elements;
using Sage.Erp100.Launcher.Data.Interfaces;
using Sage.Erp100.Launcher.Properties;
using Sage.Erp100.Launcher.State;

namespace Sage.Erp100.Launcher
{
    public partial class MainForm : RibbonForm, ILauncher
    {
        /// <summary>
        /// Adds a user-defined separator. Its `FavoriteElement` gets a fresh GUID id in "N" format
        /// (32 hex digits, no dashes), and with no context link it is appended to the end of the
        /// favorites group.
        /// </summary>
        private void AddSeparatorItemClick(object sender, ItemClickEventArgs e)
        {
            var l = new NavBarSeparatorItemEx { Tag = new FavoriteElement { Id = Guid.NewGuid().ToString("N"), ElementType = ElementType.Separator, IsUserDefined = true } };
            try
            {
                if (null == _popupLink)
                {
                    // Switches to the favorites group only when the navigation pane's popup form
                    // is not open.
                    if (navMain.ActiveGroup != nbgFavorites && null == navMain.NavPaneForm)
                    {
                        navMain.ActiveGroup = nbgFavorites;
                        nbgFavorites.Expanded = true;
                    }
                    nbgFavorites.ItemLinks.Add(l);
                    return;
                }
                // With a context link, the separator is inserted at that link's index in the
                // active group, so it appears just above the clicked item.
                navMain.ActiveGroup.ItemLinks.Insert(_popupLink.Index(), l);
            }
            finally
            {
                // Runs after either branch, including the early return above, so favorites are
                // mirrored in both cases.
                MirrorFavorites(true);
            }
        }

        /// <summary>
        /// Builds a favorite from the element behind the context link, or from the ribbon bar link
        /// when there is no context link. Image indexes come from the same source, and the bar
        /// link's `ImageIndex` serves as the small image.
        /// </summary>
        private void AddFavoriteItemClick(object sender, ItemClickEventArgs e)
        {
            //get source element
            if (null == _popupLink && null == _barLink)
                return;
            var sourceElement = (ILauncherElement)(null == _popupLink ? _barLink.Tag : _popupLink.Item.Tag);
            if (null == sourceElement)
                return;
            if (null != navMain.NavPaneForm)
                navMain.NavPaneForm.Hide();
            // The favorite gets its own new `FavoriteElement`, filled by `CopyFrom`, instead of
            // reusing the source element object as its tag.
            var clonedElement = new FavoriteElement();
            clonedElement.CopyFrom(sourceElement);
            var favItem = new NavBarItem(clonedElement.Description)
            {
                Tag = clonedElement,
                LargeImageIndex = null == _popupLink ? _barLink.LargeImageIndex : _popupLink.Item.LargeImageIndex,
                SmallImageIndex = null == _popupLink ? _barLink.ImageIndex : _popupLink.Item.SmallImageIndex,
                SuperTip = ToolTipHelper.CreateToolTip(clonedElement)
            };
            favItem.LinkClicked += NavItemInvoke;
            if (null == navMain.NavPaneForm)
            {
                navMain.ActiveGroup = nbgFavorites;
                nbgFavorites.Expanded = true;
            }
            // When the current favorites folder is public and the user lacks either the role
            // permission or write access, the user is asked whether to add to personal favorites
            // instead. The role message takes precedence when both are missing.
            if (IsPublicFavoriteFolder(_favoriteElement) && (!_publicModify || !_publicWriteable))
            {
                var unprivTxt = !_publicModify
                                    ? "Your security role does not allow editing of Public Favorites. Would you like to add this item to your personal Favorites?"
                                    : @"Insufficient permissions to write to the server's 'MAS90\Favorites' folder. Would you like to add this item to your personal Favorites?";
                // Answering No cancels without adding anything or mirroring.
                if (DialogResult.No == XtraMessageBox.Show(this, unprivTxt, "Add Favorite", MessageBoxButtons.YesNo))
                    return;
                // Clearing `_favoriteElement` and loading the folder with null switches to the
                // personal folder before the item is added.
                _favoriteElement = null;
                LoadFavoriteFolder(null);
            }
            nbgFavorites.ItemLinks.Add(favItem);
            MirrorFavorites(true);
        }

        /// <summary>
        /// With no context link this deletes all items after confirmation. Otherwise it removes
        /// only the clicked link, and web links are handled separately from favorites.
        /// </summary>
        private void DeleteItemClick(object sender, ItemClickEventArgs e)
        {
            if (null == _popupLink)
            {
                if (0 == nbgFavorites.ItemLinks.Count)
                    return;
                string s = String.Format("Delete all items in the {0} group?", nbgFavorites.Caption);
                if (XtraMessageBox.Show(this, s, "Delete All", MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    // Walks backwards so `RemoveAt` never shifts an index not yet visited. With
                    // three links, index 2 is removed first, then 1, and index 0 keeps its place.
                    for (var i = nbgFavorites.ItemLinks.Count - 1; 0 <= i; i--)
                    {
                        ILauncherElement element = nbgFavorites.ItemLinks[i].Element();
                        // Links with no element, or whose element reports `CanModify` as false,
                        // survive "Delete All".
                        if (null != element && element.CanModify)
                            nbgFavorites.ItemLinks.RemoveAt(i);
                    }
                    MirrorFavorites(true);
                }
                return;
            }

            // Web links come from `_userLinkElements`, so the element is removed from that list
            // and the group is rebuilt by `LoadWebLinks`. Favorites are not mirrored on this path.
            if (nbgWebLinks == _popupLink.Group)
            {
                _userLinkElements.Remove(_popupLink.Item.Tag as ILauncherElement);
                LoadWebLinks();
                return;
            }
            if (null != navMain.NavPaneForm)
                navMain.NavPaneForm.Hide();
            _popupLink.Group.ItemLinks.Remove(_popupLink);
            MirrorFavorites(true);
        }

        /// <summary>
        /// Closes the file popup, then hands the clicked link to `_rename`, which carries out the
        /// rename in the navigation bar.
        /// </summary>
        private void RenameItemClick(object sender, ItemClickEventArgs e)
        {
            if (null == _popupLink)
                return;
            pmFile.HidePopup();
            _rename.Rename(navMain, _popupLink);
        }

        /// <summary>
        /// Refreshes a renamed item's tooltip and mirrors favorites. Favorites are mirrored even
        /// when the item has no `ILauncherElement` tag.
        /// </summary>
        private void OnItemRename(object sender, NavBarItemLink item)
        {
            if (null == item)
                return;
            var element = item.Item.Tag as ILauncherElement;
            if (null != element)
            {
                if (element.ElementType == ElementType.Link)
                {
                    // Finds the module element with the same task command, compared ordinally and
                    // case-sensitively.
                    var source = _moduleElements.FindElement(t => t.TaskCommand.Equals(element.TaskCommand, StringComparison.Ordinal));
                    // Alias text is written only when the new description differs from the
                    // module's own. For example, renaming "Customer Maintenance" to "Customers"
                    // gives "Alias for Customer Maintenance" followed by the location on a new
                    // line.
                    if (null != source && !element.Description.Equals(source.Description))
                        element.TipContent = string.Format("Alias for {0}\r\n{1}", source.Description, source.Location);
                }
                item.Item.SuperTip = ToolTipHelper.CreateToolTip(element);
            }
            MirrorFavorites(true);
        }

        #region Child Pane Handling

        /// <summary>
        /// Left click on a group caption toggles that group, right click on a caption shows the
        /// group menu, right click on a link uses the main navigation handler, and any other button
        /// is ignored.
        /// </summary>
        private void OnNavChildMouseUp(object sender, MouseEventArgs e)
        {
            var hitTest = navChild.CalcHitInfo(e.Location);
            if (MouseButtons.Left == e.Button)
            {
                if (hitTest.InGroupCaption)
                    hitTest.Group.Expanded = !hitTest.Group.Expanded;
                return;
            }
            if (MouseButtons.Right != e.Button) return;
            if (hitTest.InGroupCaption)
            {
                var groupTxt = null == NavTaskHelper.ModuleElement ? string.Empty : NavTaskHelper.ModuleElement.Description;
                // The menu caption is "Filtered" while the task list is filtered, or otherwise the
                // current module's description. It is empty when no module element is set.
                pmGroups.MenuCaption = NavTaskHelper.IsFiltered ? "Filtered" : groupTxt;
                // An empty caption hides the menu header rather than showing a blank one.
                pmGroups.ShowCaption = !string.IsNullOrEmpty(pmGroups.MenuCaption);
                pmGroups.ShowPopup(navChild.PointToScreen(e.Location));
                return;
            }
            if (hitTest.InLink)
                OnNavMouseUp(sender, e);
        }

        /// <summary>
        /// Sets every group in the child pane to the same expanded state. The collapse and expand
        /// menu items share this method.
        /// </summary>
        private void ExpandChildGroups(bool expanded)
        {
            foreach (NavBarGroup g in navChild.Groups)
                g.Expanded = expanded;
        }

        private void CollapseItemClick(object sender, ItemClickEventArgs e)
        {
            ExpandChildGroups(false);
        }

        private void ExpandItemClick(object sender, ItemClickEventArgs e)
        {
            ExpandChildGroups(true);
        }

        #endregion

        #region State

        /// <summary>
        /// Records a group's position and both visibility flags. The arguments must not be null.
        /// </summary>
        private static void CaptureGroupState(GroupState state, NavBarGroup group)
        {
            if (null == state)
                throw new ArgumentNullException("state");
            if (null == group)
                throw new ArgumentNullException("group");

            state.Index = group.Index();
            state.NavigationPaneVisible = group.NavigationPaneVisible;
            state.Visible = group.Visible;
        }

        /// <summary>
        /// Writes the current UI layout into `_state` and persists it. Any exception is logged
        /// rather than thrown.
        /// </summary>
        private void CaptureState()
        {
            try
            {
                // The toolbar layout goes to its own XML file, separate from `_state`, and
                // `ApplyState` reads it back from the same path.
                ribbonControl.Toolbar.SaveLayoutToXml(PathingUtils.Toolbar);

                _state.ShowFavorites = _showFavorites;
                _state.ShowWebContent = _showWebContent;
                _state.ShowRecent = _showRecent;

                _state.WebAddresses = _webTaskMgr.Addresses.ToList();
                _state.WebAddressIndex = tabWeb.SelectedTabPageIndex;
                // Full screen is always stored as false, so it is never restored on the next
                // start.
                _state.FullScreen = false;

                _state.AppState.Save(this);
                _state.StatusBar = statusBar.Visible;

                _state.Ribbon.Minimized = ribbonControl.Minimized;
                _state.Ribbon.PageIndex = ribbonControl.SelectedPage.PageIndex;

                // Besides the general ribbon flag, the minimized state is also kept per mode, so
                // toolbar mode and normal mode each remember their own setting.
                if (_state.ToolBarMode)
                    _state.ToolbarRibbonMinimized = ribbonControl.Minimized;
                else
                    _state.NormalRibbonMinimized = ribbonControl.Minimized;

                // True for any location except Below. `ApplyState` changes the location only when
                // this is false.
                _state.Ribbon.DefaultToolbarLocation = (RibbonQuickAccessToolbarLocation.Below != ribbonControl.ToolbarLocation);

                _state.NavWidth = splitMain.SplitterPosition;
                _state.TasksWidth = splitContainer.SplitterPosition;

                // `ActiveGroup` is always written as 0, and the real index is kept in
                // `ActiveGroup2`. A null active group is stored as index 0.
                _state.NavPane.ActiveGroup = 0;
                _state.NavPane.ActiveGroup2 = null == navMain.ActiveGroup ? 0 : navMain.ActiveGroup.Index();
                _state.NavPane.Expanded = NavPaneState.Expanded == navMain.OptionsNavPane.NavPaneState;
                // When expanded, the live control width is saved. When collapsed, the last
                // configured expanded width is kept instead, so a collapsed pane 40 pixels wide
                // does not overwrite an expanded width of, say, 230.
                _state.NavPane.ExpandedWidth = _state.NavPane.Expanded ? navMain.Size.Width : navMain.OptionsNavPane.ExpandedWidth;
                _state.NavPane.MaxVisibleGroups = navMain.NavigationPaneMaxVisibleGroups;

                CaptureGroupState(_state.WebGroup, nbgWebLinks);
                CaptureGroupState(_state.ModuleGroup, nbgModules);
                CaptureGroupState(_state.FavoriteGroup, nbgFavorites);
                CaptureGroupState(_state.RecentGroup, nbgRecent);

                _state.Save();
            }
            catch (Exception ex)
            {
                _log.Error("Exception raised during CaptureState.", ex);
            }
            finally
            {
                // In a finally block, so favorites, recent items and user links are saved even
                // when capturing the layout fails.
                SaveFavorites();
                SaveRecent();
                SaveUserLinks();
            }
        }

        /// <summary>
        /// Moves a group back to its saved index and restores its visibility. The move happens only
        /// when the current index differs, for example moving the favorites group from index 0 to
        /// index 2.
        /// </summary>
        private static void ApplyGroupState(GroupState state, NavBarGroup group)
        {
            if (null == state)
                throw new ArgumentNullException("state");
            if (null == group)
                throw new ArgumentNullException("group");

            var index = group.Index();
            if (index != state.Index)
                group.NavBar.Groups.Move(index, state.Index);
            group.NavigationPaneVisible = state.NavigationPaneVisible;
            group.Visible = state.Visible;
        }

        /// <summary>
        /// Restores the layout saved by `CaptureState`. Errors are logged, and the settings after
        /// the failing step are not applied.
        /// </summary>
        private void ApplyState()
        {
            // The form is hidden here and shown again by the finally block in `LoadMetadataAndUi`,
            // not by this method.
            Visible = false;
            try
            {
                if (File.Exists(PathingUtils.Toolbar))
                {
                    try
                    {
                        ribbonControl.Toolbar.RestoreLayoutFromXml(PathingUtils.Toolbar);
                    }
                    catch (Exception)
                    {
                        ribbonControl.Toolbar.ItemLinks.Clear();
                    }
                }

                SetApplicationScale(_state.Scale);
                    
                ribbonControl.Minimized = _state.Ribbon.Minimized;
                // A saved page index outside the current page range falls back to the first page.
                ribbonControl.SelectedPage = _state.Ribbon.PageIndex >= 0 && _state.Ribbon.PageIndex < ribbonControl.Pages.Count
                                 ? ribbonControl.Pages[_state.Ribbon.PageIndex]
                                 : ribbonControl.Pages[0];
                if (!_state.Ribbon.DefaultToolbarLocation)
                    ribbonControl.ToolbarLocation = RibbonQuickAccessToolbarLocation.Below;

                nbgWebLinks.Caption = Settings.Default.WebGroup;
                nbgModules.Caption = Settings.Default.ModuleGroup;
                nbgFavorites.Caption = Settings.Default.FavoriteGroup;
                nbgRecent.Caption = Settings.Default.RecentGroup;

                // Reads the navigation bar's non-public `StateInfo` property by reflection and
                // registers the four groups at positions 0 to 3 as initialized. The step is
                // skipped if the property is absent or returns null.
                const string FieldName = "StateInfo";
                const BindingFlags flags = BindingFlags.GetProperty | BindingFlags.Instance | BindingFlags.NonPublic;
                PropertyInfo pi = navMain.GetType().GetProperty(FieldName, flags);
                if (pi != null)
                {
                    var info = (NavBarCustomizationInfo)pi.GetValue(navMain);
                    if (null != info)
                    {
                        info.Add(nbgWebLinks, new NavBarGroupCustomizationInfo(0, true));
                        info.Add(nbgModules, new NavBarGroupCustomizationInfo(1, true));
                        info.Add(nbgFavorites, new NavBarGroupCustomizationInfo(2, true));
                        info.Add(nbgRecent, new NavBarGroupCustomizationInfo(3, true));
                        info.IsInitialized = true;
                    }
                }

                // In non-subscription mode the saved group states are ignored, and each group gets
                // a new `GroupState` built from its fixed position 0 to 3.
                ApplyGroupState(CommandHandler.NonSubscription ? new GroupState(0) : _state.WebGroup, nbgWebLinks);
                ApplyGroupState(CommandHandler.NonSubscription ? new GroupState(1) : _state.ModuleGroup, nbgModules);
                ApplyGroupState(CommandHandler.NonSubscription ? new GroupState(2) : _state.FavoriteGroup, nbgFavorites);
                ApplyGroupState(CommandHandler.NonSubscription ? new GroupState(3) : _state.RecentGroup, nbgRecent);

                bool wasCollapsed = !_state.NavPane.Expanded;
                var index = _state.NavPane.ActiveGroup2;
                // A negative saved index leaves no active group. An index at or beyond the group
                // count throws, and the outer catch logs it.
                if (0 > index)
                    navMain.ActiveGroup = null;
                else
                    navMain.ActiveGroup = navMain.Groups[index];
                navMain.NavigationPaneMaxVisibleGroups = _state.NavPane.MaxVisibleGroups;

                // The pane is set to collapsed before the expanded width is assigned and the final
                // state is chosen.
                navMain.OptionsNavPane.NavPaneState = NavPaneState.Collapsed;

                // Non-subscription mode with a previously collapsed pane uses fixed sizes: a 230
                // pane width, a 230 navigation splitter and a 280 task splitter. It also forces
                // the pane expanded and hides the expand and overflow buttons.
                navMain.OptionsNavPane.ExpandedWidth = CommandHandler.NonSubscription && wasCollapsed ? 230 : _state.NavPane.ExpandedWidth;
                navMain.OptionsNavPane.NavPaneState = _state.NavPane.Expanded || CommandHandler.NonSubscription ? NavPaneState.Expanded : NavPaneState.Collapsed;
                if (CommandHandler.NonSubscription)
                {
                    navMain.OptionsNavPane.ShowExpandButton = false;
                    navMain.OptionsNavPane.ShowOverflowButton = false;
                }

                splitMain.SplitterPosition = CommandHandler.NonSubscription && wasCollapsed ? 230 : _state.NavWidth;
                splitContainer.SplitterPosition = CommandHandler.NonSubscription && wasCollapsed ? 280 : _state.TasksWidth;
                statusBar.Visible = _state.StatusBar;
                statusBarItem.Down = _state.StatusBar;

                recentItems.EditValue = _state.RecentItems;

                _showFavorites = _state.ShowFavorites;
                _showWebContent = _state.ShowWebContent;
                _showRecent = _state.ShowRecent;
                showFavoriteItem.Checked = _showFavorites;
                rpFavorites.Visible = _showFavorites;
                showWebContentItem.Checked = _showWebContent;
                rpWebContent.Visible = _showWebContent;
                showRecentItem.Checked = _showRecent;
                rpRecent.Visible = _showRecent;

                // Application state is loaded after the other settings are applied.
                _state.AppState.Load(this);

                // Toolbar mode is entered last, after the ribbon and pane settings above.
                if (_state.ToolBarMode)
                    EnterToolBarMode(false);
            }
            catch (Exception ex)
            {
                _log.Error("Exception raised during ApplyState.", ex);
            }
        }

        #endregion

        /// <summary>
        /// The order matters: elements are loaded before the menus and groups that use them, and
        /// `ApplyState` runs only after those controls are filled, so group moves and page
        /// selection find their targets.
        /// </summary>
        private void LoadMetadataAndUi()
        {
            SuspendLayout();
            try
            {
                LoadElements();
                LoadFileMenu();
                LoadButtonBar();
                LoadWebLinks();
                LoadModuleMenu();
                LoadHelpBar();
                LoadRecent();
                ApplyState();
                HighlightActiveModule();

                addItem.Caption = string.Format("Add to {0}", Settings.Default.FavoriteGroup);
                // A non-empty caption from the registry group replaces both the window title and
                // the About item caption. Otherwise the existing text stays.
                var title = _state.RegistryGroup.Caption;
                if (!string.IsNullOrEmpty(title))
                {
                    Text = title;
                    aboutItem.Caption = title;
                }
                // bind static images
                BindStaticImages();
            }
            finally
            {
                // Layout is resumed and the form is shown even if loading failed, which undoes the
                // hiding done in `ApplyState`.
                ResumeLayout();
                Visible = true;
            }
        }

        /// <summary>
        /// Assigns image indexes by key name for the fixed ribbon items and group headers. If a
        /// lookup throws, the error is logged and the remaining assignments are skipped.
        /// </summary>
        private void BindStaticImages()
        {
            _log.Debug("BindStaticImages start.");
            try
            {
                supportItem.LargeImageIndex = ImageUtils.LargeImageIndex("info");
                supportItem.ImageIndex = ImageUtils.SmallImageIndex("info");
                nbgWebLinks.LargeImageIndex = ImageUtils.LargeImageIndex("web");
                nbgWebLinks.SmallImageIndex = ImageUtils.SmallImageIndex("web");
                nbgRecent.LargeImageIndex = ImageUtils.LargeImageIndex("recent");
                nbgRecent.SmallImageIndex = ImageUtils.SmallImageIndex("recent");
                editWebItem.LargeImageIndex = ImageUtils.LargeImageIndex("html");
                editWebItem.ImageIndex = ImageUtils.SmallImageIndex("html");
                // Reuses the large index already looked up for `editWebItem`, since both use the
                // "html" image.
                editWebContent.LargeImageIndex = editWebItem.LargeImageIndex;
                editWebContent.ImageIndex = ImageUtils.SmallImageIndex("html");
                nbgModules.LargeImageIndex = ImageUtils.LargeImageIndex("modules");
                nbgModules.SmallImageIndex = ImageUtils.SmallImageIndex("modules");
                nbgFavorites.LargeImageIndex = ImageUtils.LargeImageIndex("favorites");
                nbgFavorites.SmallImageIndex = ImageUtils.SmallImageIndex("favorites");
                changeModule.LargeImageIndex = ImageUtils.LargeImageIndex("module");
                changeModule.ImageIndex = ImageUtils.SmallImageIndex("module");
                changeSecondary.LargeImageIndex = ImageUtils.LargeImageIndex("chngco");
                changeSecondary.ImageIndex = ImageUtils.SmallImageIndex("chngco");
                scaleItem.LargeImageIndex = ImageUtils.LargeImageIndex("font");
                scaleItem.ImageIndex = ImageUtils.SmallImageIndex("font");
                helpItem.LargeImageIndex = ImageUtils.LargeImageIndex("help");
                helpItem.ImageIndex = ImageUtils.SmallImageIndex("help");
                aboutItem.LargeImageIndex = ImageUtils.LargeImageIndex("info");
                aboutItem.ImageIndex = ImageUtils.SmallImageIndex("info");
                navPaneItem.LargeImageIndex = ImageUtils.LargeImageIndex("navpane");
                navPaneItem.ImageIndex = ImageUtils.SmallImageIndex("navpane");
                toolBarItem.LargeImageIndex = ImageUtils.LargeImageIndex("toolbar");
                toolBarItem.ImageIndex = ImageUtils.SmallImageIndex("toolbar");
                statusBarItem.LargeImageIndex = ImageUtils.LargeImageIndex("statusbar");
                statusBarItem.ImageIndex = ImageUtils.SmallImageIndex("statusbar");
                // The three open items share the "chngco" image used by `changeSecondary`.
                openNormalItem.LargeImageIndex = ImageUtils.LargeImageIndex("chngco");
                openNormalItem.ImageIndex = ImageUtils.SmallImageIndex("chngco");
                openAltItem.LargeImageIndex = ImageUtils.LargeImageIndex("chngco");
                openAltItem.ImageIndex = ImageUtils.SmallImageIndex("chngco");
                openNewAltItem.LargeImageIndex = ImageUtils.LargeImageIndex("chngco");
                openNewAltItem.ImageIndex = ImageUtils.SmallImageIndex("chngco");
            }
            catch (Exception ex)
            {
                _log.Error("Exception raised during BindStaticImages.", ex);
            }
            finally
            {
                _log.Debug("BindStaticImages complete.");
            }
        }
    }
}

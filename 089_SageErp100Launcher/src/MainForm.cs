/*
 * Part of the launcher's main window: a subscription prompt, the switch from loaded to ready once
 * startup is complete, and drag and drop into the navMain favorites group. During a drag,
 * OnNavDragEnter switches to the favorites group, may expand a collapsed pane and calls CanDrop.
 * OnNavDragOver picks the drop effect and asks CalcDragHover whether a hovered link should open.
 * OnNavDragDrop creates the new items, and OnNavDragLeave undoes the work of the enter handler.
 * The handlers share _dragExpand, _lastDragDest and its timestamp, and _popupLink, and each one
 * keeps the shell's drag image in step through IDropTargetHelper.
 */
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraNavBar;
using NavPaneState = DevExpress.XtraNavBar.NavPaneState;
using DevExpress.XtraNavBar.ViewInfo;
using DevExpress.XtraTab;
using Sage.Erp100.Common;
using Sage.Erp100.Common.Interfaces;
using Sage.Erp100.DragDrop;
using Sage.Erp100.Launcher.Bie;
using Sage.Erp100.Launcher.Command;
using Sage.Erp100.Launcher.Data;
using Sage.Erp100.Launcher.Data.Elements;
using Sage.Erp100.Launcher.Data.Interfaces;
using Sage.Erp100.Launcher.State;
using Sage.Erp100.Native;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace Sage.Erp100.Launcher
{
    public partial class MainForm : DevExpress.XtraBars.Ribbon.RibbonForm, ILauncher
    {
        /// <summary>
        /// Shows a Yes/No prompt saying the operation needs a subscription, and asks CommandHandler
        /// to open the home page only when the user picks Yes.
        /// </summary>
        private static void OnNonSubscription()
        {
            var result = System.Windows.Forms.MessageBox.Show("The requested operation is only available with a Contoso Suite subscription license. Would you like to display the Contoso Suite home page to learn more?",
                "Feature not available.", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Information);
            if (result == DialogResult.Yes)
                CommandHandler.ExecutePage(@"https://www.contoso.example/en-us/products/suite", false, null);
        }

        private static void UpdateSubscriptionState()
        {
            var state = CommandHandler.NonSubscription;
        }

        private readonly Dictionary<int, string> _messageValues;
        private readonly UiState _state;
        private readonly WebConfig _webConfig;
        private readonly WebTaskManager _webTaskMgr;
        private PublicFavoriteWatcher _watcher;
        private NativeEvent _spsWaitHandle;
        /// <summary>
        /// Marked volatile so that a read on any thread sees the latest assignment without taking a
        /// lock.
        /// </summary>
        private volatile ILauncherElement _publicFavoriteElement;
        private List<ILauncherElement> _helpElements;
        private List<ILauncherElement> _fileElements;
        private List<ILauncherElement> _buttonElements;
        private List<ILauncherElement> _linkElements;
        private List<ILauncherElement> _userLinkElements;
        private List<ILauncherElement> _moduleElements;
        private List<ILauncherElement> _recentElements;
        private ILauncherElement _moduleElement;
        private ILauncherElement _favoriteElement;
        /// <summary>
        /// Set by CalcDragHover just before it calls OpenLinkItem(ExecuteFlags.Client), so it names
        /// the popup link to open.
        /// </summary>
        private NavBarItemLink _popupLink;
        /// <summary>
        /// Paired with _lastDragDestTime: the link under the cursor during a drag, and the
        /// TickCount at which the cursor first reached it.
        /// </summary>
        private NavBarItemLink _lastDragDest;
        private BarButtonItem _barLink;
        private BieManager _bieManager;
        /// <summary>
        /// CheckLoaded goes on only when this equals LoadFlags.All exactly.
        /// </summary>
        private LoadFlags _flags;
        private readonly IHomePage _homePage;
        private int _toolBarHeight;
        private int _pageQueueCount;
        private int _scale;
        private long _lastDragDestTime;
        private bool _favoritesLoaded;
        /// <summary>
        /// _loaded is set once CheckLoaded starts its final step, and _ready is set only later,
        /// when tmrReady fires.
        /// </summary>
        private bool _loaded;
        private bool _ready;
        private bool _closeNotification;
        private bool _closed;
        /// <summary>
        /// True only while the current drag has expanded a collapsed nav pane, so that leaving or
        /// dropping collapses the pane again.
        /// </summary>
        private bool _dragExpand;
        /// <summary>
        /// A drop into the public favorites folder needs both of these flags, and CanDrop tells the
        /// user which one is missing.
        /// </summary>
        private bool _publicModify;
        private bool _publicWriteable;
        private bool _ignoreModuleChange;
        private string _serverPath;
        private string _helpFile;
        private string _helpPath;
        private string _secondaryCompany;
        private string _company;
        private string _userDisplay;
        private string _userId;
        private string _systemDate;

        private IContainer components;
        private SplitContainerControl splitMain;
        private RibbonControl ribbonControl;
        private BarButtonItem helpItem;
        private BarButtonItem supportItem;
        private BarButtonItem statusCompany;
        private BarButtonItem statusModule;
        private BarButtonItem statusUser;
        private BarButtonItem statusDate;
        private RibbonGalleryBarItem rgbiSkins;
        private RibbonPage rpView;
        private RibbonPageGroup skinsRibbonPageGroup;
        private RibbonPage rpHelp;
        private RibbonPageGroup rpgHelp;
        private RibbonStatusBar statusBar;
        private NavBarControl navMain;
        private NavBarGroup nbgModules;
        private NavBarGroup nbgFavorites;
        private ImageCollection ImageCollection;
        private ImageCollection ImageCollectionLarge;
        private SplitContainerControl splitContainer;
        private RibbonPage rpHome;
        private PopupMenu pmFile;
        private RibbonPage rpModules;
        private RibbonPageGroup rpgActions;
        private BarButtonItem aboutItem;
        private RibbonPageGroup rpgAbout;
        private PanelControl pnlChild;
        private NavBarControl navChild;
        private BarButtonItem changeSecondary;
        private BarButtonItem changeModule;
        private BarCheckItem cbSortModules;
        private BarCheckItem cbSortMenus;
        private BarCheckItem cbSortTasks;
        private RibbonPageGroup rpArrangement;
        private SearchControl searchTasks;
        private BarButtonItem openItem;
        private BarButtonItem addSeparatorItem;
        private BarButtonItem deleteItem;
        private BarButtonItem renameItem;
        private PopupMenu pmMain;
        private BarButtonItem addItem;
        private NavBarGroup nbgWebLinks;
        private PopupMenu pmGroups;
        private BarButtonItem collapseItem;
        private BarButtonItem expandItem;
        private BarSubItem openWithItem;
        private BarButtonItem openNormalItem;
        private BarButtonItem openAltItem;
        private BarButtonItem openNewAltItem;
        private BarSubItem navPaneItem;
        private BarButtonItem statusBarItem;
        private RibbonPageGroup rpgLayout;
        private BarButtonItem optionsItem;
        private BarCheckItem visibleItem;
        private BarCheckItem normalItem;
        private BarCheckItem minimizedItem;
        private RibbonPage rpFavorites;
        private BarButtonItem barButtonItem1;
        private BarCheckItem showFavoriteItem;
        private BarButtonItem addFolderItem;
        private BarSubItem scaleItem;
        private BarCheckItem scaleDefault;
        private BarCheckItem scaleMedium;
        private BarCheckItem scaleLarge;
        private XtraTabControl tabWeb;
        private BarButtonItem openBrowserItem;
        private PopupMenu pmWeb;
        private BarButtonItem editWebItem;
        private RibbonPageGroup rpgWebContent;
        private BarButtonItem closeTabItem;
        private BarButtonItem closeOtherTabItem;
        private BarButtonItem addShortcutItem;
        private BarAndDockingController barAndDockingController;
        private BarButtonItem editWebContent;
        private BarButtonItem toolBarItem;
        private BarCheckItem scaleExtraLarge;
        private RibbonPage rpWebContent;
        private BarCheckItem showWebContentItem;
        private PopupMenu pmRibbon;
        private BarButtonItem showQATBelow;
        private BarCheckItem ribbonMinimize;
        private BarButtonItem showQATAbove;
        private BarButtonItem editContent;
        private BarButtonItem runInIE;
        private DefaultToolTipController ttcMain;
        private BarCheckItem cbUseIEMode;
        private BarCheckItem cbDefaultContextMenus;
        private System.Windows.Forms.Timer tmrReady;
        private NavBarGroup nbgRecent;
        private BarCheckItem showRecentItem;
        private RibbonPage rpRecent;
        private BarEditItem recentItems;
        private RepositoryItemSpinEdit repositoryItemSpinEdit1;
        private RibbonPageGroup rpgRecent;
        private BarStaticItem recentLabel;
        private BarButtonItem barButtonItem2;
        private BarSubItem barSubItem1;
        private BarButtonItem addLinkItem;

        private void CheckLoaded()
        {
            // Makes repeated calls do nothing once the final step has begun.
            if (_loaded)
                return;
            // This is an equality test, not a bit test, so every flag in All must be set and no
            // other flag.
            if (_flags != (LoadFlags.All))
                return;
            _loaded = true;
            try
            {
                // Cleared before the task starts, so that WaitOne waits for a new signal rather
                // than an earlier one.
                _resetEvent.Reset();
                // The wait runs on a pool thread so that the UI thread never blocks on it.
                Task.Run(() =>
                {
                    CommandHandler.PostExternal((IntPtr)194u, (IntPtr)2016u, false);    // CbtHook-Post TaskSync message.
                    // Waits at most 2000 ms, and the continuation runs whether the event was
                    // signalled or the wait timed out, because the result is ignored.
                    _resetEvent.WaitOne(2000);
                }).ContinueWith(t =>
                {
                    var scale = _state.Scale;
                    // The value rises in steps of 4 from 8: scale 0 gives 8, and scale 2 gives 8 +
                    // 2 * 4 = 16.
                    var message = 8 + (scale * 4);
                    CommandHandler.PostExternal((IntPtr)193, (IntPtr)message, false);
                    // The continuation is not on the UI thread, so the timer is enabled through
                    // BeginInvoke, and OnReadyTimer later sets _ready.
                    BeginInvoke(new MethodInvoker(() => { tmrReady.Enabled = true; }));
                });
            }
            catch (Exception ex)
            {
                // Only exceptions thrown while the task is being scheduled reach this handler;
                // exceptions inside the task or its continuation do not.
                _log.Error("Exception during loaded state processing.", ex);
            }
        }

        private void OnReadyTimer(object sender, EventArgs e)
        {
            // Disables itself first, so _ready is set once for each time the timer is started.
            tmrReady.Enabled = false;
            _ready = true;
        }

        private void OnNavPaneStateChanged(object sender, EventArgs e)
        {
            // A collapsed pane falls back to the control's default drag flags, and an expanded
            // pane accepts drags from inside and drops from outside the control.
            navMain.DragDropFlags = navMain.OptionsNavPane.NavPaneState == NavPaneState.Collapsed ? NavBarDragDrop.Default : NavBarDragDrop.AllowDrag | NavBarDragDrop.AllowDrop | NavBarDragDrop.AllowOuterDrop;
        }

        private static NavBarItemLink GetDragLink(System.Windows.Forms.IDataObject data)
        {
            // Returns null when there is no data, when the data has no NavBarItemLink format, or
            // when that format holds some other type, so a non-null result means the drag came
            // from a nav bar link.
            if (data == null)
                return null;
            if (!data.GetDataPresent(typeof(NavBarItemLink)))
                return null;
            return data.GetData(typeof(NavBarItemLink)) as NavBarItemLink;
        }

        private SuperToolTip CreateDragTip(string message)
        {
            // Builds the refusal hint that CanDrop shows, with a fixed "Public Favorites" title
            // over gray text.
            var tip = new SuperToolTip();
            var args = new SuperToolTipSetupArgs
            {
                Title = { Text = "Public Favorites"},
                Contents = { Text = message }
            };
            args.Contents.Appearance.ForeColor = Color.Gray;
            tip.Setup(args);
            return tip;
        }

        private bool CanDrop(System.Windows.Forms.DragEventArgs eventArgs)
        {
            //
            // Calculates if a dragged element can be dropped at a specified location:
            //
            var point = navMain.PointToClient(new Point(eventArgs.X, eventArgs.Y));
            var info = navMain.CalcHitInfo(point);
            // Over an existing link, with a favorite folder loaded, a link is refused when its
            // item is tagged with nbgFavorites or its element cannot be modified; with no folder
            // loaded, only the second test applies, and an item with a null Tag passes both.
            if (info.InLink)
            {
                if (_favoriteElement != null)
                {
                    if ((info.Link != null) && (info.Link.Item.Tag != null) && (info.Link.Item.Tag.Equals(nbgFavorites) || !info.Link.Element().CanModify))
                    {
                        eventArgs.Effect = DragDropEffects.None;
                        return false;
                    }
                }
                else if ((info.Link != null) && (info.Link.Item.Tag != null) && !info.Link.Element().CanModify)
                {
                    eventArgs.Effect = DragDropEffects.None;
                    return false;
                }
            }
            // This test does not depend on the cursor position, and the hint names the missing
            // security role first and a missing server write permission second.
            if (IsPublicFavoriteFolder(_favoriteElement) && !(_publicModify && _publicWriteable))
            {
                var args = new ToolTipControllerShowEventArgs
                {
                    SuperTip = CreateDragTip(!_publicModify ? "Your security role does not allow editing of Public Favorites." : @"Insufficient permissions to write to the server's 'MAS90\Favorites' folder."),
                    ToolTipType = ToolTipType.SuperTip
                };
                // The hint is placed at the cursor's screen position and stays up until
                // OnNavDragLeave hides it.
                ToolTipController.DefaultController.ShowHint(args, navMain.PointToScreen(point));
                eventArgs.Effect = DragDropEffects.None;
                return false;
            }
            // Accepts a nav bar link or a shell drop and leaves Effect unchanged when it accepts,
            // so the caller sets the effect.
            var canDrop = (GetDragLink(eventArgs.Data) != null) || ShellUtils.IsSystemDrop(eventArgs.Data);
            if (!canDrop)
                eventArgs.Effect = DragDropEffects.None;
            return canDrop;
        }

        private void OnNavDragEnter(object sender, System.Windows.Forms.DragEventArgs eventArgs)
        {
            // Cleared on each enter, so that only an expansion made by this drag is undone later.
            _dragExpand = false;
            // Switches to the favorites group before CanDrop runs, so the switch happens even when
            // the drop is then refused.
            if (navMain.ActiveGroup != nbgFavorites)
            {
                navMain.ActiveGroup = nbgFavorites;
                nbgFavorites.Expanded = true;
            }
            try
            {
                if (!CanDrop(eventArgs))
                    return;
                if (navMain.OptionsNavPane.NavPaneState == NavPaneState.Collapsed)
                {
                    navMain.OptionsNavPane.NavPaneState = NavPaneState.Expanded;
                    _dragExpand = true;
                }
                // A nav bar link keeps its effect here because OnNavDragOver chooses between Move
                // and Copy, while shell data gets Copy|Link.
                if (GetDragLink(eventArgs.Data) != null)
                    return;
                eventArgs.Effect = DragDropEffects.Copy | DragDropEffects.Link;

            }
            finally
            {
                // Runs on every path, refusals included, so the shell helper always gets a
                // DragEnter to match the later DragOver and DragLeave; any exception from the
                // helper is swallowed and the drag goes on without a shell image.
                var position = System.Windows.Forms.Cursor.Position;
                var point = new Win32Point { x = position.X, y = position.Y };
                var helper = (IDropTargetHelper)new DragDropHelper();
                try
                {
                    helper.DragEnter(IntPtr.Zero, (System.Runtime.InteropServices.ComTypes.IDataObject)eventArgs.Data, ref point, (int)eventArgs.Effect);
                }
                catch
                {

                }
            }
        }

        private void OnNavDragLeave(object sender, EventArgs eventArgs)
        {
            // Hides any refusal hint that CanDrop showed.
            ToolTipController.DefaultController.HideHint();
            var helper = (IDropTargetHelper)new DragDropHelper();
            // Collapses the pane only if this drag was the one that expanded it.
            if (_dragExpand)
            {
                navMain.OptionsNavPane.NavPaneState = NavPaneState.Collapsed;
                _dragExpand = false;
            }
            helper.DragLeave();
        }

        private void OnNavDragOver(object sender, NavBarDragDropEventArgs e)
        {
            //
            // When expanded source points to begin 'nbgFavorites.Tag' & Copy.
            // When collapsed source points to nothing & None.
            //
            var link = GetDragLink(e.Data);
            var position = Cursor.Position;
            try
            {
                var canDrop = CanDrop(e);
                // Shell data gets Copy|Link only over the favorites group, and only this path
                // forwards the effect to the shell helper.
                if (link == null)
                {
                    e.Effect = canDrop && (e.Group == nbgFavorites) ? DragDropEffects.Copy | DragDropEffects.Link : DragDropEffects.None;

                    var helper = (IDropTargetHelper)new DragDropHelper();
                    var point = new Win32Point { x = position.X, y = position.Y };
                    helper.DragOver(ref point, (int)e.Effect);
                    return;
                }
                if (canDrop)
                    e.Effect = (e.Group == nbgFavorites) ? (link.Group == nbgFavorites) ? DragDropEffects.Move : DragDropEffects.Copy : DragDropEffects.None;
                else
                    e.Effect = DragDropEffects.None;
            }
            finally
            {
                // Runs in finally, after the effect is set, so hover expansion is checked even
                // when the drop is refused.
                CalcDragHover(link, position);
            }
        }

        private void CalcDragHover(NavBarItemLink link, Point point)
        {
            //
            // Expand a tasks popup menu if hovered over for 1.5s.
            //
            var element = link?.Element();
            // Dragging a popup element never triggers hover expansion.
            if ((element != null) && (element.ElementType == ElementType.Popup))
                return;
            var info = navMain.CalcHitInfo(navMain.PointToClient(point));
            // Moving off a link resets the hover, so the 1500 ms wait starts again on the next
            // link.
            if (!info.InLink || (info.Link == null))
            {
                _lastDragDest = null;
                return;
            }

            // A new target only records the link and the time, so the first sample over a link
            // never opens it.
            if (info.Link != _lastDragDest)
            {
                _lastDragDest = info.Link;
                _lastDragDestTime = Environment.TickCount;
                return;
            }
            // Measured in TickCount milliseconds: for a hover that started at 10000, a sample at
            // 11200 gives 1200 and waits, while a sample at 11600 gives 1600 and goes on.
            if (Environment.TickCount - _lastDragDestTime < 1500)
                return;

            element = _lastDragDest.Element();
            // A target that is not a popup either loads the favorites root, when its tag is
            // nbgFavorites, or does nothing; the target is cleared in both cases, so it cannot
            // fire again until the hover starts over.
            if (element?.ElementType != ElementType.Popup)
            {
                if ((_lastDragDest.Item.Tag != null) && _lastDragDest.Item.Tag.Equals(nbgFavorites))
                    LoadFavoriteFolder(null);
                _lastDragDest = null;
                return;
            }
            // Clearing _lastDragDest means the user must hover for another 1.5 s before the next
            // expansion.
            _popupLink = _lastDragDest;
            _lastDragDest = null;
            OpenLinkItem(ExecuteFlags.Client);
        }

        private void OnNavDragDrop(object sender, NavBarDragDropEventArgs e)
        {
            var link = GetDragLink(e.Data);
            try
            {
                // A drop from outside the nav bar: the data is checked again with CanDrop before
                // any item is created.
                if (link == null)
                {
                    if (!CanDrop(e))
                        return;
                    // Shell items dropped from outside are resolved here, and the finally block
                    // disposes each of them on every path.
                    var links = ShellUtils.GetPidl(e.Data);
                    try
                    {
                        // With no shell items but link data, one TextHandler favorite is made; the
                        // JSON link is used first, and without a JSON title an address of 80
                        // characters shows its first 60 characters plus "...", 63 characters in
                        // all.
                        if ((links.Count == 0) && ShellUtils.IsLinkDrop(e.Data))
                        {
                            var json = ShellUtils.GetJsonLink(e.Data);
                            var link2 = json?.Uri ?? ShellUtils.GetLink(e.Data);
                            var title = json?.Title ?? ((link2.Length > 60) ? link2.Substring(0, 60) + "..." : link2);
                            var item = new NavBarItem(title);
                            // The Id is a new random GUID, so dropping the same address twice
                            // gives two separate favorites.
                            var element = new FavoriteElement
                            {
                                Id = Guid.NewGuid().ToString("N"),
                                Description = title,
                                ElementType = ElementType.TextHandler,
                                TaskCommand = link2,
                                ImageId = "html",
                                TipContent = @"Link to address " + link2
                            };
                            item.SmallImageIndex = ImageUtils.SmallImageIndex(element.ImageId);
                            item.Tag = element;
                            item.SuperTip = ToolTipHelper.CreateToolTip(element);
                            item.LinkClicked += NavItemInvoke;
                            link = e.Group.ItemLinks.Add(item);
                            // A negative InsertPosition leaves the new link where Add put it.
                            if (e.InsertPosition >= 0)
                                e.Group.ItemLinks.Move(link.Index(), e.InsertPosition);
                            return;
                        }
                        _log.Info($"{links.Count} external object(s) were dropped and handled.");
                        // Each shell item becomes a separate favorite; each one is moved to the
                        // same InsertPosition, so items placed later land in front of those placed
                        // earlier.
                        foreach (var pidl in links)
                        {
                            var item = new NavBarItem(pidl.Description);
                            var tip = pidl.Location;
                            if (String.IsNullOrEmpty(tip))
                                tip = "System Folder";
                            var element = new FavoriteElement
                            {
                                Description = pidl.Description,
                                ElementType = ElementType.PidlHandler,
                                TipContent = tip,
                                TaskCommand = pidl.ToString()
                            };
                            // The Id comes from the task command, so the same shell object dropped
                            // again gets the same Id, and the same Id is used as the image cache
                            // key.
                            element.Id = BaseElement.StringToGuid(element.TaskCommand).ToString("N");
                            element.ImageId = element.Id;
                            item.SmallImageIndex = ImageUtils.AddImage(pidl.Image, element.Id, true);
                            // When a single shell item is also a link drop, the favorite becomes a
                            // TextHandler with the link address and the html image, even though
                            // the shell image was already added.
                            if ((links.Count == 1) && ShellUtils.IsLinkDrop(e.Data))
                            {
                                var link2 = ShellUtils.GetLink(e.Data);
                                element.TaskCommand = link2;
                                element.ElementType = ElementType.TextHandler;
                                element.ImageId = "html";
                                element.TipContent = link2;
                                item.SmallImageIndex = ImageUtils.SmallImageIndex(element.ImageId);
                            }
                            item.Tag = element;
                            item.SuperTip = ToolTipHelper.CreateToolTip(element);
                            item.LinkClicked += NavItemInvoke;
                            link = e.Group.ItemLinks.Add(item);
                            if (e.InsertPosition >= 0)
                                e.Group.ItemLinks.Move(link.Index(), e.InsertPosition);
                        }
                    }
                    finally
                    {
                        var position = Cursor.Position;
                        var point = new Win32Point { x = position.X, y = position.Y };
                        var helper = (IDropTargetHelper)new DragDropHelper();
                        // Completes the shell drag-image sequence, then sets Effect to None, so
                        // the drag source is told that nothing was moved.
                        helper.Drop((System.Runtime.InteropServices.ComTypes.IDataObject)e.Data, ref point, (int)e.Effect);
                        e.Effect = DragDropEffects.None;
                        foreach (var pidl in links)
                        {
                            ((IDisposable)pidl)?.Dispose();
                        }
                    }
                    return;
                }
                // Only Copy is handled here, so a Move inside the favorites group returns without
                // creating anything.
                if (e.Effect != DragDropEffects.Copy)
                    return;
                //
                // Just copy the task to our menu.
                //
                var element2 = link.Item is NavBarSeparatorItemEx ? new NavBarSeparatorItemEx() : new NavBarItem(link.Caption);
                var element3 = new FavoriteElement();
                element3.CopyFrom(link.Element());
                element2.SuperTip = ToolTipHelper.CreateToolTip(element3);
                element2.Tag = element3;
                element2.LargeImageIndex = link.Item.LargeImageIndex;
                element2.SmallImageIndex = link.Item.SmallImageIndex;
                element2.LinkClicked += NavItemInvoke;
                // Replaces the dragged data with the link of the new copy and reports Move instead
                // of Copy, and the source link in its own group is left as it was.
                e.Data.SetData(e.Group.ItemLinks.Add(element2));
                e.Effect = DragDropEffects.Move;
            }
            finally
            {
                // Runs on every drop path, refused drops included, so a pane that the drag
                // expanded always collapses again.
                if (_dragExpand)
                {
                    navMain.OptionsNavPane.NavPaneState = NavPaneState.Collapsed;
                    _dragExpand = false;
                }
            }
        }

        private void OnNavMainDragDrop(object sender, System.Windows.Forms.DragEventArgs e)
        {
            // After every drop on this control, calls MirrorFavorites with true.
            MirrorFavorites(true);
        }
    }
}

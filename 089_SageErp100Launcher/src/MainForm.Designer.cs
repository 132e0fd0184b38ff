using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.IO.Packaging;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.Utils.Drawing;
using DevExpress.Utils.Menu;
using DevExpress.Utils.Svg;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraBars.Ribbon.ViewInfo;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraNavBar;
using DevExpress.XtraNavBar.ViewInfo;
using DevExpress.XtraTab;
using DevExpress.XtraTab.Buttons;
using DevExpress.XtraTab.Drawing;
using DevExpress.XtraTab.ViewInfo;
using log4net;
using Sage.Erp100.Native;
using Control = System.Windows.Forms.Control;
using ToolTipAnchor = DevExpress.Utils.ToolTipAnchor;
using ToolTipTitleItem = DevExpress.Utils.ToolTipTitleItem;
using XtraTabButton = DevExpress.XtraTab.Buttons.XtraTabButton;
using XtraTabPage = DevExpress.XtraTab.XtraTabPage;

namespace Sage.Erp100.Launcher {
  public partial class MainForm : RibbonForm, Common.Interfaces.ILauncher {
    /// <summary>
    /// Builds the launcher window's controls. Each BeginInit/SuspendLayout is paired with
    /// EndInit/ResumeLayout at the end, so properties apply together. StatusBarItemClick tells
    /// status items apart by Tag (200, 201, 202), and OnScaleItemClick gets the scale level from
    /// Tag "0" to "3". Recent count is limited to 1–100.
    /// </summary>
    void InitializeComponent() {
      components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
      SuperToolTip tipStatusBar = new SuperToolTip();
      ToolTipTitleItem tipStatusBarTitle = new ToolTipTitleItem();
      ToolTipItem tipStatusBarContent = new ToolTipItem();
      SuperToolTip tipScaling = new SuperToolTip();
      ToolTipTitleItem tipScalingTitle = new ToolTipTitleItem();
      ToolTipItem tipScalingContent = new ToolTipItem();
      SuperToolTip tipNavPane = new SuperToolTip();
      ToolTipTitleItem tipNavPaneTitle = new ToolTipTitleItem();
      ToolTipItem tipNavPaneContent = new ToolTipItem();
      SuperToolTip tipStatusModule = new SuperToolTip();
      ToolTipTitleItem tipStatusModTitle = new ToolTipTitleItem();
      ToolTipItem tipStatusModContent = new ToolTipItem();
      SuperToolTip tipStatusCompany = new SuperToolTip();
      ToolTipTitleItem tipStatusCompTitle = new ToolTipTitleItem();
      ToolTipItem tipStatusCompContent = new ToolTipItem();
      SuperToolTip tipStatusUser = new SuperToolTip();
      ToolTipTitleItem tipStatusUserTitle = new ToolTipTitleItem();
      ToolTipItem tipStatusUserContent = new ToolTipItem();
      SuperToolTip tipStatusDate = new SuperToolTip();
      ToolTipTitleItem tipStatusDateTitle = new ToolTipTitleItem();
      ToolTipItem tipStatusDateContent = new ToolTipItem();
      SuperToolTip tipAbout = new SuperToolTip();
      ToolTipTitleItem tipAboutTitle = new ToolTipTitleItem();
      ToolTipItem tipAboutContent = new ToolTipItem();
      SuperToolTip tipSecondary = new SuperToolTip();
      ToolTipTitleItem tipSecondaryTitle = new ToolTipTitleItem();
      ToolTipItem tipSecondaryContent = new ToolTipItem();
      SuperToolTip tipModule = new SuperToolTip();
      ToolTipTitleItem tipModuleTitle = new ToolTipTitleItem();
      ToolTipItem tipModuleContent = new ToolTipItem();
      SuperToolTip tipToolBar = new SuperToolTip();
      ToolTipTitleItem tipToolBarTitle = new ToolTipTitleItem();
      ToolTipItem tipToolBarContent = new ToolTipItem();
      SuperToolTip tipWebItem = new SuperToolTip();
      ToolTipTitleItem tipWebItemTitle = new ToolTipTitleItem();
      ToolTipItem tipWebItemContent = new ToolTipItem();
      DevExpress.XtraEditors.Controls.EditorButtonImageOptions backwardButtonImageOptions = new DevExpress.XtraEditors.Controls.EditorButtonImageOptions();
      DevExpress.Utils.SerializableAppearanceObject backwardAppearance = new DevExpress.Utils.SerializableAppearanceObject();
      SuperToolTip tipBackward = new SuperToolTip();
      ToolTipTitleItem tipBackwardTitle = new ToolTipTitleItem();
      ToolTipItem tipBackwardContent = new ToolTipItem();
      DevExpress.XtraEditors.Controls.EditorButtonImageOptions forwardButtonImageOptions = new DevExpress.XtraEditors.Controls.EditorButtonImageOptions();
      DevExpress.Utils.SerializableAppearanceObject forwardAppearance = new DevExpress.Utils.SerializableAppearanceObject();
      SuperToolTip tipForward = new SuperToolTip();
      ToolTipTitleItem tipForwardTitle = new ToolTipTitleItem();
      ToolTipItem tipForwardContent = new ToolTipItem();
      this.splitMain = new DevExpress.XtraEditors.SplitContainerControl();
      this.navMain = new DevExpress.XtraNavBar.NavBarControl();
      this.nbgWebLinks = new DevExpress.XtraNavBar.NavBarGroup();
      this.nbgModules = new DevExpress.XtraNavBar.NavBarGroup();
      this.nbgFavorites = new DevExpress.XtraNavBar.NavBarGroup();
      this.nbgRecent = new DevExpress.XtraNavBar.NavBarGroup();
      this.ImageCollectionLarge = new DevExpress.Utils.ImageCollection(this.components);
      this.ImageCollection = new DevExpress.Utils.ImageCollection(this.components);
      this.splitContainer = new DevExpress.XtraEditors.SplitContainerControl();
      this.pnlChild = new DevExpress.XtraEditors.PanelControl();
      this.navChild = new DevExpress.XtraNavBar.NavBarControl();
      this.searchTasks = new DevExpress.XtraEditors.SearchControl();
      this.ribbonControl = new DevExpress.XtraBars.Ribbon.RibbonControl();
      this.pmFile = new DevExpress.XtraBars.PopupMenu(this.components);
      this.barAndDockingController = new DevExpress.XtraBars.BarAndDockingController(this.components);
      this.helpItem = new DevExpress.XtraBars.BarButtonItem();
      this.supportItem = new DevExpress.XtraBars.BarButtonItem();
      this.statusCompany = new DevExpress.XtraBars.BarButtonItem();
      this.statusModule = new DevExpress.XtraBars.BarButtonItem();
      this.rgbiSkins = new DevExpress.XtraBars.RibbonGalleryBarItem();
      this.statusUser = new DevExpress.XtraBars.BarButtonItem();
      this.statusDate = new DevExpress.XtraBars.BarButtonItem();
      this.aboutItem = new DevExpress.XtraBars.BarButtonItem();
      this.changeSecondary = new DevExpress.XtraBars.BarButtonItem();
      this.changeModule = new DevExpress.XtraBars.BarButtonItem();
      this.cbSortModules = new DevExpress.XtraBars.BarCheckItem();
      this.cbSortMenus = new DevExpress.XtraBars.BarCheckItem();
      this.cbSortTasks = new DevExpress.XtraBars.BarCheckItem();
      this.openItem = new DevExpress.XtraBars.BarButtonItem();
      this.addSeparatorItem = new DevExpress.XtraBars.BarButtonItem();
      this.deleteItem = new DevExpress.XtraBars.BarButtonItem();
      this.renameItem = new DevExpress.XtraBars.BarButtonItem();
      this.addItem = new DevExpress.XtraBars.BarButtonItem();
      this.collapseItem = new DevExpress.XtraBars.BarButtonItem();
      this.expandItem = new DevExpress.XtraBars.BarButtonItem();
      this.openWithItem = new DevExpress.XtraBars.BarSubItem();
      this.openNormalItem = new DevExpress.XtraBars.BarButtonItem();
      this.openAltItem = new DevExpress.XtraBars.BarButtonItem();
      this.openNewAltItem = new DevExpress.XtraBars.BarButtonItem();
      this.navPaneItem = new DevExpress.XtraBars.BarSubItem();
      this.normalItem = new DevExpress.XtraBars.BarCheckItem();
      this.minimizedItem = new DevExpress.XtraBars.BarCheckItem();
      this.optionsItem = new DevExpress.XtraBars.BarButtonItem();
      this.statusBarItem = new DevExpress.XtraBars.BarButtonItem();
      this.visibleItem = new DevExpress.XtraBars.BarCheckItem();
      this.barButtonItem1 = new DevExpress.XtraBars.BarButtonItem();
      this.showFavoriteItem = new DevExpress.XtraBars.BarCheckItem();
      this.addFolderItem = new DevExpress.XtraBars.BarButtonItem();
      this.scaleItem = new DevExpress.XtraBars.BarSubItem();
      this.scaleDefault = new DevExpress.XtraBars.BarCheckItem();
      this.scaleMedium = new DevExpress.XtraBars.BarCheckItem();
      this.scaleLarge = new DevExpress.XtraBars.BarCheckItem();
      this.scaleExtraLarge = new DevExpress.XtraBars.BarCheckItem();
      this.openBrowserItem = new DevExpress.XtraBars.BarButtonItem();
      this.editWebItem = new DevExpress.XtraBars.BarButtonItem();
      this.closeTabItem = new DevExpress.XtraBars.BarButtonItem();
      this.closeOtherTabItem = new DevExpress.XtraBars.BarButtonItem();
      this.addShortcutItem = new DevExpress.XtraBars.BarButtonItem();
      this.editWebContent = new DevExpress.XtraBars.BarButtonItem();
      this.toolBarItem = new DevExpress.XtraBars.BarButtonItem();
      this.showWebContentItem = new DevExpress.XtraBars.BarCheckItem();
      this.showQATBelow = new DevExpress.XtraBars.BarButtonItem();
      this.ribbonMinimize = new DevExpress.XtraBars.BarCheckItem();
      this.showQATAbove = new DevExpress.XtraBars.BarButtonItem();
      this.editContent = new DevExpress.XtraBars.BarButtonItem();
      this.runInIE = new DevExpress.XtraBars.BarButtonItem();
      this.cbUseIEMode = new DevExpress.XtraBars.BarCheckItem();
      this.cbDefaultContextMenus = new DevExpress.XtraBars.BarCheckItem();
      this.showRecentItem = new DevExpress.XtraBars.BarCheckItem();
      this.recentItems = new DevExpress.XtraBars.BarEditItem();
      this.repositoryItemSpinEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit();
      this.recentLabel = new DevExpress.XtraBars.BarStaticItem();
      this.barButtonItem2 = new DevExpress.XtraBars.BarButtonItem();
      this.barSubItem1 = new DevExpress.XtraBars.BarSubItem();
      this.addLinkItem = new DevExpress.XtraBars.BarButtonItem();
      this.rpHome = new DevExpress.XtraBars.Ribbon.RibbonPage();
      this.rpWebContent = new DevExpress.XtraBars.Ribbon.RibbonPage();
      this.rpModules = new DevExpress.XtraBars.Ribbon.RibbonPage();
      this.rpgActions = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
      this.rpFavorites = new DevExpress.XtraBars.Ribbon.RibbonPage();
      this.rpRecent = new DevExpress.XtraBars.Ribbon.RibbonPage();
      this.rpView = new DevExpress.XtraBars.Ribbon.RibbonPage();
      this.skinsRibbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
      this.rpgLayout = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
      this.rpgWebContent = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
      this.rpgRecent = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
      this.rpArrangement = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
      this.rpHelp = new DevExpress.XtraBars.Ribbon.RibbonPage();
      this.rpgHelp = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
      this.rpgAbout = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
      this.statusBar = new DevExpress.XtraBars.Ribbon.RibbonStatusBar();
      this.tabWeb = new DevExpress.XtraTab.XtraTabControl();
      this.pmWeb = new DevExpress.XtraBars.PopupMenu(this.components);
      this.ttcMain = new DevExpress.Utils.DefaultToolTipController(this.components);
      this.pmRibbon = new DevExpress.XtraBars.PopupMenu(this.components);
      this.pmMain = new DevExpress.XtraBars.PopupMenu(this.components);
      this.pmGroups = new DevExpress.XtraBars.PopupMenu(this.components);
      this.tmrReady = new System.Windows.Forms.Timer(this.components);
      ((System.ComponentModel.ISupportInitialize)(this.splitMain)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.splitMain.Panel1)).BeginInit();
      this.splitMain.Panel1.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.splitMain.Panel2)).BeginInit();
      this.splitMain.Panel2.SuspendLayout();
      this.splitMain.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.navMain)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.ImageCollectionLarge)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.ImageCollection)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.splitContainer)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.splitContainer.Panel1)).BeginInit();
      this.splitContainer.Panel1.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.splitContainer.Panel2)).BeginInit();
      this.splitContainer.Panel2.SuspendLayout();
      this.splitContainer.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.pnlChild)).BeginInit();
      this.pnlChild.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.navChild)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.searchTasks.Properties)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.ribbonControl)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.pmFile)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.barAndDockingController)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.repositoryItemSpinEdit1)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.tabWeb)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.pmWeb)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.pmRibbon)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.pmMain)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.pmGroups)).BeginInit();
      this.SuspendLayout();
      // 
      // splitMain
      // 
      this.splitMain.AccessibleName = "PrimarySplitter";
      this.splitMain.Cursor = System.Windows.Forms.Cursors.Hand;
      this.splitMain.Dock = System.Windows.Forms.DockStyle.Fill;
      this.splitMain.Location = new System.Drawing.Point(0, 158);
      this.splitMain.Margin = new System.Windows.Forms.Padding(0);
      this.splitMain.Name = "splitMain";
      this.splitMain.Padding = new System.Windows.Forms.Padding(7, 8, 7, 8);
      // 
      // splitMain.Panel1
      // 
      this.splitMain.Panel1.Controls.Add(this.navMain);
      this.splitMain.Panel1.Text = "Panel1";
      // 
      // splitMain.Panel2
      // 
      this.splitMain.Panel2.Controls.Add(this.splitContainer);
      this.splitMain.Panel2.Text = "Panel2";
      this.splitMain.Size = new System.Drawing.Size(1248, 653);
      this.splitMain.SplitterPosition = 229;
      this.splitMain.TabIndex = 0;
      this.splitMain.Text = "splitContainerControl1";
      this.splitMain.ToolTipController = this.ttcMain.DefaultController;
      // 
      // navMain
      // 
      this.navMain.AccessibleName = "NavigationPane";
      this.navMain.ActiveGroup = this.nbgWebLinks;
      this.navMain.Dock = System.Windows.Forms.DockStyle.Fill;
      this.navMain.DragDropFlags = DevExpress.XtraNavBar.NavBarDragDrop.AllowDrag | DevExpress.XtraNavBar.NavBarDragDrop.AllowDrop | DevExpress.XtraNavBar.NavBarDragDrop.AllowOuterDrop;
      this.navMain.ForeColor = System.Drawing.Color.Black;
      this.navMain.Groups.AddRange(new DevExpress.XtraNavBar.NavBarGroup[] {
            this.nbgWebLinks,
            this.nbgModules,
            this.nbgFavorites,
            this.nbgRecent});
      this.navMain.LargeImages = this.ImageCollectionLarge;
      this.navMain.Location = new System.Drawing.Point(0, 0);
      this.navMain.Name = "navMain";
      this.navMain.OptionsNavPane.AllowOptionsMenuItem = true;
      this.navMain.OptionsNavPane.ExpandedWidth = 229;
      this.navMain.PaintStyleKind = DevExpress.XtraNavBar.NavBarViewKind.NavigationPane;
      this.navMain.Size = new System.Drawing.Size(229, 637);
      this.navMain.SmallImages = this.ImageCollection;
      this.navMain.StoreDefaultPaintStyleName = true;
      this.navMain.TabIndex = 0;
      this.navMain.NavDragOver += new DevExpress.XtraNavBar.ViewInfo.NavBarDragDropEventHandler(this.OnNavDragOver);
      this.navMain.NavDragDrop += new DevExpress.XtraNavBar.ViewInfo.NavBarDragDropEventHandler(this.OnNavDragDrop);
      this.navMain.CustomDrawLink += new DevExpress.XtraNavBar.ViewInfo.CustomDrawNavBarElementEventHandler(this.OnNavCustomDrawLink);
      this.navMain.NavPaneStateChanged += new System.EventHandler(this.OnNavPaneStateChanged);
      this.navMain.ActiveGroupChanged += new DevExpress.XtraNavBar.NavBarGroupEventHandler(this.OnMainActiveGroupChanged);
      this.navMain.NavPaneMinimizedGroupFormShowing += new System.EventHandler<DevExpress.XtraNavBar.NavPaneMinimizedGroupFormShowingEventArgs>(this.OnNavPaneMinimizedGroupFormShowing);
      this.navMain.NavPaneOptionsCanEditGroupFont += new System.EventHandler<DevExpress.XtraNavBar.NavPaneOptionsCanEditGroupFontEventArgs>(this.OnNavPaneOptionsCanEditGroupFont);
      this.navMain.NavPaneOptionsReset += new System.EventHandler<DevExpress.XtraNavBar.NavPaneOptionsResetEventArgs>(this.OnNavPaneOptionsReset);
      this.navMain.DragDrop += new System.Windows.Forms.DragEventHandler(this.OnNavMainDragDrop);
      this.navMain.DragEnter += new System.Windows.Forms.DragEventHandler(this.OnNavDragEnter);
      this.navMain.DragLeave += new System.EventHandler(this.OnNavDragLeave);
      this.navMain.MouseUp += new System.Windows.Forms.MouseEventHandler(this.OnNavMouseUp);
      // 
      // nbgWebLinks
      // 
      this.nbgWebLinks.Caption = "Web Content";
      this.nbgWebLinks.Expanded = true;
      this.nbgWebLinks.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
      this.nbgWebLinks.Name = "nbgWebLinks";
      // 
      // nbgModules
      // 
      this.nbgModules.Caption = "Modules";
      this.nbgModules.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
      this.nbgModules.Name = "nbgModules";
      // 
      // nbgFavorites
      // 
      this.nbgFavorites.Caption = "Favorites";
      this.nbgFavorites.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
      this.nbgFavorites.Name = "nbgFavorites";
      // 
      // nbgRecent
      // 
      this.nbgRecent.Caption = "Recent";
      this.nbgRecent.DragDropFlags = DevExpress.XtraNavBar.NavBarDragDrop.None;
      this.nbgRecent.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
      this.nbgRecent.Name = "nbgRecent";
      // 
      // ImageCollectionLarge
      // 
      this.ImageCollectionLarge.ImageSize = new System.Drawing.Size(32, 32);
      this.ImageCollectionLarge.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("ImageCollectionLarge.ImageStream")));
      this.ImageCollectionLarge.TransparentColor = System.Drawing.Color.Transparent;
      // 
      // ImageCollection
      // 
      this.ImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("ImageCollection.ImageStream")));
      this.ImageCollection.TransparentColor = System.Drawing.Color.FromArgb(((int)(((byte)(1)))), ((int)(((byte)(1)))), ((int)(((byte)(1)))));
      // 
      // splitContainer
      // 
      this.splitContainer.AccessibleName = "SecondarySplitter";
      this.splitContainer.Dock = System.Windows.Forms.DockStyle.Fill;
      this.splitContainer.Location = new System.Drawing.Point(0, 0);
      this.splitContainer.Margin = new System.Windows.Forms.Padding(0);
      this.splitContainer.Name = "splitContainer";
      // 
      // splitContainer.Panel1
      // 
      this.splitContainer.Panel1.Appearance.BackColor = System.Drawing.SystemColors.Window;
      this.splitContainer.Panel1.Appearance.Options.UseBackColor = true;
      this.splitContainer.Panel1.Controls.Add(this.pnlChild);
      this.splitContainer.Panel1.Text = "Library Master";
      // 
      // splitContainer.Panel2
      // 
      this.splitContainer.Panel2.Controls.Add(this.tabWeb);
      this.splitContainer.Panel2.Text = "Panel2";
      this.splitContainer.Size = new System.Drawing.Size(995, 637);
      this.splitContainer.SplitterPosition = 279;
      this.splitContainer.TabIndex = 2;
      this.splitContainer.Text = "splitContainerControl1";
      this.splitContainer.ToolTipController = this.ttcMain.DefaultController;
      // 
      // pnlChild
      // 
      this.ttcMain.SetAllowHtmlText(this.pnlChild, DevExpress.Utils.DefaultBoolean.Default);
      this.pnlChild.Controls.Add(this.navChild);
      this.pnlChild.Controls.Add(this.searchTasks);
      this.pnlChild.Dock = System.Windows.Forms.DockStyle.Fill;
      this.pnlChild.Location = new System.Drawing.Point(0, 0);
      this.pnlChild.Name = "pnlChild";
      this.pnlChild.Size = new System.Drawing.Size(279, 637);
      this.pnlChild.TabIndex = 2;
      this.pnlChild.SizeChanged += new System.EventHandler(this.ChildPanelSizeChanged);
      // 
      // navChild
      // 
      this.navChild.AccessibleName = "TasksPane";
      this.navChild.Appearance.Background.BackColor = System.Drawing.Color.White;
      this.navChild.Appearance.Background.BackColor2 = System.Drawing.Color.White;
      this.navChild.Appearance.Background.BorderColor = System.Drawing.Color.White;
      this.navChild.Appearance.Background.ForeColor = System.Drawing.Color.White;
      this.navChild.Appearance.Background.Options.UseBackColor = true;
      this.navChild.Appearance.Background.Options.UseBorderColor = true;
      this.navChild.Appearance.Background.Options.UseForeColor = true;
      this.navChild.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
      this.navChild.DragDropFlags = DevExpress.XtraNavBar.NavBarDragDrop.AllowDrag;
      this.navChild.LargeImages = this.ImageCollectionLarge;
      this.navChild.Location = new System.Drawing.Point(2, 36);
      this.navChild.Margin = new System.Windows.Forms.Padding(0, 6, 0, 6);
      this.navChild.Name = "navChild";
      this.navChild.NavigationPaneGroupClientHeight = 80;
      this.navChild.OptionsNavPane.ExpandedWidth = 327;
      this.navChild.Size = new System.Drawing.Size(327, 762);
      this.navChild.SmallImages = this.ImageCollection;
      this.navChild.StoreDefaultPaintStyleName = true;
      this.navChild.TabIndex = 0;
      this.navChild.Text = "Library Master";
      this.navChild.MouseUp += new System.Windows.Forms.MouseEventHandler(this.OnNavChildMouseUp);
      // 
      // searchTasks
      // 
      this.searchTasks.Dock = System.Windows.Forms.DockStyle.Top;
      this.searchTasks.Location = new System.Drawing.Point(2, 2);
      this.searchTasks.Margin = new System.Windows.Forms.Padding(0, 0, 0, 6);
      this.searchTasks.MenuManager = this.ribbonControl;
      this.searchTasks.Name = "searchTasks";
      this.searchTasks.Properties.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.searchTasks.Properties.Appearance.Options.UseFont = true;
      this.searchTasks.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat;
      this.searchTasks.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Repository.ClearButton(),
            new DevExpress.XtraEditors.Repository.SearchButton()});
      this.searchTasks.Properties.EditValueChangedDelay = 1000;
      this.searchTasks.Properties.EditValueChangedFiringMode = DevExpress.XtraEditors.Controls.EditValueChangedFiringMode.Buffered;
      this.searchTasks.Properties.NullValuePrompt = "Search all tasks...";
      this.searchTasks.Size = new System.Drawing.Size(275, 22);
      this.searchTasks.TabIndex = 1;
      this.searchTasks.Paint += new System.Windows.Forms.PaintEventHandler(this.SearchPaint);
      this.searchTasks.MouseEnter += new System.EventHandler(this.SearchTasksMouseEnter);
      // 
      // ribbonControl
      // 
      this.ribbonControl.AccessibleName = "RibbonControl";
      this.ribbonControl.AllowDrop = true;
      this.ribbonControl.AllowMdiChildButtons = false;
      this.ribbonControl.ApplicationButtonDropDownControl = this.pmFile;
      this.ribbonControl.ApplicationButtonText = "File";
      this.ribbonControl.Controller = this.barAndDockingController;
      this.ribbonControl.ExpandCollapseItem.Id = 0;
      this.ribbonControl.Images = this.ImageCollection;
      this.ribbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.ribbonControl.ExpandCollapseItem,
            this.helpItem,
            this.supportItem,
            this.statusCompany,
            this.statusModule,
            this.rgbiSkins,
            this.statusUser,
            this.statusDate,
            this.aboutItem,
            this.changeSecondary,
            this.changeModule,
            this.cbSortModules,
            this.cbSortMenus,
            this.cbSortTasks,
            this.openItem,
            this.addSeparatorItem,
            this.deleteItem,
            this.renameItem,
            this.addItem,
            this.collapseItem,
            this.expandItem,
            this.openWithItem,
            this.openNormalItem,
            this.openAltItem,
            this.openNewAltItem,
            this.navPaneItem,
            this.statusBarItem,
            this.optionsItem,
            this.visibleItem,
            this.normalItem,
            this.minimizedItem,
            this.barButtonItem1,
            this.showFavoriteItem,
            this.addFolderItem,
            this.scaleItem,
            this.scaleDefault,
            this.scaleMedium,
            this.scaleLarge,
            this.openBrowserItem,
            this.editWebItem,
            this.closeTabItem,
            this.closeOtherTabItem,
            this.addShortcutItem,
            this.editWebContent,
            this.toolBarItem,
            this.scaleExtraLarge,
            this.showWebContentItem,
            this.showQATBelow,
            this.ribbonMinimize,
            this.showQATAbove,
            this.editContent,
            this.runInIE,
            this.cbUseIEMode,
            this.cbDefaultContextMenus,
            this.showRecentItem,
            this.recentItems,
            this.recentLabel,
            this.barButtonItem2,
            this.barSubItem1,
            this.addLinkItem});
      this.ribbonControl.LargeImages = this.ImageCollectionLarge;
      this.ribbonControl.Location = new System.Drawing.Point(0, 0);
      this.ribbonControl.MaxItemId = 20;
      this.ribbonControl.Name = "ribbonControl";
      this.ribbonControl.PageHeaderItemLinks.Add(this.toolBarItem);
      this.ribbonControl.PageHeaderItemLinks.Add(this.supportItem);
      this.ribbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.rpHome,
            this.rpWebContent,
            this.rpModules,
            this.rpFavorites,
            this.rpRecent,
            this.rpView,
            this.rpHelp});
      this.ribbonControl.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemSpinEdit1});
      this.ribbonControl.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonControlStyle.Office2010;
      this.ribbonControl.ShowDisplayOptionsMenuButton = DevExpress.Utils.DefaultBoolean.True;
      this.ribbonControl.ShowExpandCollapseButton = DevExpress.Utils.DefaultBoolean.True;
      this.ribbonControl.Size = new System.Drawing.Size(1248, 158);
      this.ribbonControl.StatusBar = this.statusBar;
      this.ribbonControl.ShowCustomizationMenu += new DevExpress.XtraBars.Ribbon.RibbonCustomizationMenuEventHandler(this.OnShowCustomizationMenu);
      this.ribbonControl.ScreenModeChanged += new DevExpress.XtraBars.Ribbon.RibbonScreenModeChangedEventHandler(this.OnScreenModeChanged);
      this.ribbonControl.MinimizedChanged += new System.EventHandler(this.OnRibbonExpandCollapse);
      this.ribbonControl.MouseUp += new System.Windows.Forms.MouseEventHandler(this.OnMouseUp);
      // 
      // pmFile
      // 
      this.pmFile.MenuCaption = "File";
      this.pmFile.Name = "pmFile";
      this.pmFile.Ribbon = this.ribbonControl;
      // 
      // barAndDockingController
      // 
      this.barAndDockingController.PropertiesBar.AllowLinkLighting = false;
      // 
      // helpItem
      // 
      this.helpItem.Caption = "Help Topics";
      this.helpItem.Hint = "Start the program help system";
      this.helpItem.Id = 1;
      this.helpItem.Name = "helpItem";
      this.helpItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
      this.helpItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.HelpItemClick);
      // 
      // supportItem
      // 
      this.supportItem.Caption = "Customer Support";
      this.supportItem.Id = 2;
      this.supportItem.Name = "supportItem";
      this.supportItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
      this.supportItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.SupportItemClick);
      // 
      // statusCompany
      // 
      this.statusCompany.Id = 3;
      this.statusCompany.Name = "statusCompany";
      this.statusCompany.SmallWithoutTextWidth = 340;
      this.statusCompany.SmallWithTextWidth = 340;
      tipStatusCompTitle.Text = "Company Code";
      tipStatusCompContent.LeftIndent = 6;
      tipStatusCompContent.Text = "Click to change the current company code.";
      tipStatusCompany.Items.Add(tipStatusCompTitle);
      tipStatusCompany.Items.Add(tipStatusCompContent);
      this.statusCompany.SuperTip = tipStatusCompany;
      this.statusCompany.Tag = ((object)(200));
      this.statusCompany.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.StatusBarItemClick);
      // 
      // statusModule
      // 
      this.statusModule.Caption = "Library Master";
      this.statusModule.Id = 4;
      this.statusModule.Name = "statusModule";
      this.statusModule.SmallWithoutTextWidth = 240;
      this.statusModule.SmallWithTextWidth = 240;
      tipStatusModTitle.Text = "Current Module";
      tipStatusModContent.LeftIndent = 6;
      tipStatusModContent.Text = "Click to change the current module.";
      tipStatusModule.Items.Add(tipStatusModTitle);
      tipStatusModule.Items.Add(tipStatusModContent);
      this.statusModule.SuperTip = tipStatusModule;
      this.statusModule.Tag = ((object)(0));
      this.statusModule.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ChangeModule);
      // 
      // rgbiSkins
      // 
      this.rgbiSkins.Caption = "Skins";
      this.rgbiSkins.Gallery.AllowHoverImages = true;
      this.rgbiSkins.Gallery.Appearance.ItemCaptionAppearance.Normal.Options.UseFont = true;
      this.rgbiSkins.Gallery.Appearance.ItemCaptionAppearance.Normal.Options.UseTextOptions = true;
      this.rgbiSkins.Gallery.Appearance.ItemCaptionAppearance.Normal.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center;
      this.rgbiSkins.Gallery.ColumnCount = 4;
      this.rgbiSkins.Gallery.FixedHoverImageSize = false;
      this.rgbiSkins.Gallery.ImageSize = new System.Drawing.Size(32, 17);
      this.rgbiSkins.Gallery.ItemImageLocation = DevExpress.Utils.Locations.Top;
      this.rgbiSkins.Gallery.RowCount = 4;
      this.rgbiSkins.Id = 60;
      this.rgbiSkins.ImageOptions.Image = global::Sage.Erp100.Launcher.Properties.Resources.Sage2016x64;
      this.rgbiSkins.Name = "rgbiSkins";
      this.rgbiSkins.Tag = "Ignore";
      // 
      // statusUser
      // 
      this.statusUser.Caption = "All";
      this.statusUser.CategoryGuid = new System.Guid("6ffddb2b-9015-4d97-a4c1-91613e0ef537");
      this.statusUser.Id = 5;
      this.statusUser.Name = "statusUser";
      this.statusUser.SmallWithoutTextWidth = 180;
      this.statusUser.SmallWithTextWidth = 180;
      tipStatusUserTitle.Text = "User Code";
      tipStatusUserContent.LeftIndent = 6;
      tipStatusUserContent.Text = "Click to change the current user.";
      tipStatusUser.Items.Add(tipStatusUserTitle);
      tipStatusUser.Items.Add(tipStatusUserContent);
      this.statusUser.SuperTip = tipStatusUser;
      this.statusUser.Tag = ((object)(202));
      this.statusUser.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.StatusBarItemClick);
      // 
      // statusDate
      // 
      this.statusDate.Caption = "01/01/2015";
      this.statusDate.CategoryGuid = new System.Guid("6ffddb2b-9015-4d97-a4c1-91613e0ef537");
      this.statusDate.Id = 6;
      this.statusDate.Name = "statusDate";
      this.statusDate.SmallWithoutTextWidth = 140;
      this.statusDate.SmallWithTextWidth = 140;
      tipStatusDateTitle.Text = "Module Date";
      tipStatusDateContent.LeftIndent = 6;
      tipStatusDateContent.Text = "Click to change the module date.";
      tipStatusDate.Items.Add(tipStatusDateTitle);
      tipStatusDate.Items.Add(tipStatusDateContent);
      this.statusDate.SuperTip = tipStatusDate;
      this.statusDate.Tag = ((object)(201));
      this.statusDate.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.StatusBarItemClick);
      // 
      // aboutItem
      // 
      this.aboutItem.AccessibleName = "About";
      this.aboutItem.Caption = "Sage 100";
      this.aboutItem.Id = 7;
      this.aboutItem.Name = "aboutItem";
      this.aboutItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
      tipAboutTitle.Text = "Sage 100";
      tipAboutContent.LeftIndent = 6;
      tipAboutContent.Text = "Displays the About dialog.";
      tipAbout.Items.Add(tipAboutTitle);
      tipAbout.Items.Add(tipAboutContent);
      this.aboutItem.SuperTip = tipAbout;
      this.aboutItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.AboutItemClick);
      // 
      // changeSecondary
      // 
      this.changeSecondary.AccessibleName = "ChangeSecondaryCompany";
      this.changeSecondary.Caption = "Change Secondary Company";
      this.changeSecondary.Id = 8;
      this.changeSecondary.Name = "changeSecondary";
      this.changeSecondary.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
      tipSecondaryTitle.Text = "Change Secondary Company";
      tipSecondaryContent.LeftIndent = 6;
      tipSecondaryContent.Text = "Opens the Company dialog and allows for the selection of an alternate company cod" +
    "e to use when launching tasks.";
      tipSecondary.Items.Add(tipSecondaryTitle);
      tipSecondary.Items.Add(tipSecondaryContent);
      this.changeSecondary.SuperTip = tipSecondary;
      this.changeSecondary.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ChangeSecondaryCompany);
      // 
      // changeModule
      // 
      this.changeModule.AccessibleName = "ChangeModule";
      this.changeModule.Caption = "Change Current Module";
      this.changeModule.Id = 9;
      this.changeModule.Name = "changeModule";
      this.changeModule.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
      tipModuleTitle.Text = "Change Current Module";
      tipModuleContent.LeftIndent = 6;
      tipModuleContent.Text = "Opens the Change Module dialog and allows for selection of a new accounting modul" +
    "e.";
      tipModule.Items.Add(tipModuleTitle);
      tipModule.Items.Add(tipModuleContent);
      this.changeModule.SuperTip = tipModule;
      this.changeModule.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ChangeModule);
      // 
      // cbSortModules
      // 
      this.cbSortModules.AccessibleName = "SortModules";
      this.cbSortModules.Caption = "Sort module list";
      this.cbSortModules.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText;
      this.cbSortModules.Id = 10;
      this.cbSortModules.Name = "cbSortModules";
      this.cbSortModules.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.SortModulesItemClick);
      // 
      // cbSortMenus
      // 
      this.cbSortMenus.AccessibleName = "SortMenus";
      this.cbSortMenus.Caption = "Sort module menus";
      this.cbSortMenus.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText;
      this.cbSortMenus.Id = 11;
      this.cbSortMenus.Name = "cbSortMenus";
      this.cbSortMenus.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.SortMenusItemClick);
      // 
      // cbSortTasks
      // 
      this.cbSortTasks.AccessibleName = "SortTasks";
      this.cbSortTasks.Caption = "Sort module menu tasks";
      this.cbSortTasks.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText;
      this.cbSortTasks.Id = 12;
      this.cbSortTasks.Name = "cbSortTasks";
      this.cbSortTasks.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.SortTasksItemClick);
      // 
      // openItem
      // 
      this.openItem.Caption = "Open";
      this.openItem.Id = 13;
      this.openItem.Name = "openItem";
      this.openItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.OpenItemClick);
      // 
      // addSeparatorItem
      // 
      this.addSeparatorItem.Caption = "Insert Separator";
      this.addSeparatorItem.Id = 14;
      this.addSeparatorItem.Name = "addSeparatorItem";
      this.addSeparatorItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.AddSeparatorItemClick);
      // 
      // deleteItem
      // 
      this.deleteItem.Caption = "Delete";
      this.deleteItem.Id = 15;
      this.deleteItem.Name = "deleteItem";
      this.deleteItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.DeleteItemClick);
      // 
      // renameItem
      // 
      this.renameItem.Caption = "Rename";
      this.renameItem.Id = 16;
      this.renameItem.Name = "renameItem";
      this.renameItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.RenameItemClick);
      // 
      // addItem
      // 
      this.addItem.AccessibleName = "AddToFavorite";
      this.addItem.Caption = "Add to Favorites";
      this.addItem.Id = 17;
      this.addItem.Name = "addItem";
      this.addItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.AddFavoriteItemClick);
      // 
      // collapseItem
      // 
      this.collapseItem.Caption = "Collapse All &Groups";
      this.collapseItem.Id = 18;
      this.collapseItem.Name = "collapseItem";
      this.collapseItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.CollapseItemClick);
      // 
      // expandItem
      // 
      this.expandItem.Caption = "E&xpand All Groups";
      this.expandItem.Id = 19;
      this.expandItem.Name = "expandItem";
      this.expandItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExpandItemClick);
      // 
      // openWithItem
      // 
      this.openWithItem.Caption = "Open with";
      this.openWithItem.Id = 20;
      this.openWithItem.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.openNormalItem),
            new DevExpress.XtraBars.LinkPersistInfo(this.openAltItem),
            new DevExpress.XtraBars.LinkPersistInfo(this.openNewAltItem)});
      this.openWithItem.Name = "openWithItem";
      // 
      // openNormalItem
      // 
      this.openNormalItem.Caption = "Current Company";
      this.openNormalItem.Id = 21;
      this.openNormalItem.Name = "openNormalItem";
      this.openNormalItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.OpenItemClick);
      // 
      // openAltItem
      // 
      this.openAltItem.Caption = "Secondary Company";
      this.openAltItem.Id = 22;
      this.openAltItem.Name = "openAltItem";
      this.openAltItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.OpenAltItemClick);
      // 
      // openNewAltItem
      // 
      this.openNewAltItem.Caption = "New Secondary Company";
      this.openNewAltItem.Id = 23;
      this.openNewAltItem.Name = "openNewAltItem";
      this.openNewAltItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.OpenNewAltItemClick);
      // 
      // navPaneItem
      // 
      this.navPaneItem.Caption = "Navigation Pane";
      this.navPaneItem.Id = 24;
      this.navPaneItem.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.normalItem),
            new DevExpress.XtraBars.LinkPersistInfo(this.minimizedItem),
            new DevExpress.XtraBars.LinkPersistInfo(this.optionsItem, true)});
      this.navPaneItem.Name = "navPaneItem";
      this.navPaneItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
      tipNavPaneTitle.Text = "Navigation Pane";
      tipNavPaneContent.LeftIndent = 6;
      tipNavPaneContent.Text = "Changes the options for the Navigation Pane.";
      tipNavPane.Items.Add(tipNavPaneTitle);
      tipNavPane.Items.Add(tipNavPaneContent);
      this.navPaneItem.SuperTip = tipNavPane;
      this.navPaneItem.Popup += new System.EventHandler(this.OnNavPaneItemPopup);
      // 
      // normalItem
      // 
      this.normalItem.Caption = "Normal";
      this.normalItem.Id = 25;
      this.normalItem.Name = "normalItem";
      this.normalItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.OnNormalItemClick);
      // 
      // minimizedItem
      // 
      this.minimizedItem.Caption = "Minimized";
      this.minimizedItem.Id = 26;
      this.minimizedItem.Name = "minimizedItem";
      this.minimizedItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.OnMinimizedItemClick);
      // 
      // optionsItem
      // 
      this.optionsItem.Caption = "Options...";
      this.optionsItem.Id = 27;
      this.optionsItem.Name = "optionsItem";
      this.optionsItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.OnOptionsItemClick);
      // 
      // statusBarItem
      // 
      this.statusBarItem.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
      this.statusBarItem.Caption = "Status Bar";
      this.statusBarItem.Id = 28;
      this.statusBarItem.Name = "statusBarItem";
      this.statusBarItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
      tipStatusBarTitle.Text = "Status Bar";
      tipStatusBarContent.LeftIndent = 6;
      tipStatusBarContent.Text = "Toggles the visibility for the Status Bar.";
      tipStatusBar.Items.Add(tipStatusBarTitle);
      tipStatusBar.Items.Add(tipStatusBarContent);
      this.statusBarItem.SuperTip = tipStatusBar;
      this.statusBarItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.OnStatusBarItemClick);
      // 
      // visibleItem
      // 
      this.visibleItem.Caption = "Visible";
      this.visibleItem.Id = 29;
      this.visibleItem.Name = "visibleItem";
      this.visibleItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.OnStatusBarItemClick);
      // 
      // barButtonItem1
      // 
      this.barButtonItem1.Caption = "Visible";
      this.barButtonItem1.Id = 30;
      this.barButtonItem1.Name = "barButtonItem1";
      // 
      // showFavoriteItem
      // 
      this.showFavoriteItem.BindableChecked = true;
      this.showFavoriteItem.Caption = "Show Favorites in the Ribbon";
      this.showFavoriteItem.CategoryGuid = new System.Guid("6ffddb2b-9015-4d97-a4c1-91613e0ef537");
      this.showFavoriteItem.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText;
      this.showFavoriteItem.Checked = true;
      this.showFavoriteItem.Id = 31;
      this.showFavoriteItem.Name = "showFavoriteItem";
      this.showFavoriteItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ShowFavoriteClick);
      // 
      // addFolderItem
      // 
      this.addFolderItem.Caption = "Insert Folder";
      this.addFolderItem.Id = 32;
      this.addFolderItem.Name = "addFolderItem";
      this.addFolderItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.AddFolderItemClick);
      // 
      // scaleItem
      // 
      this.scaleItem.Caption = "Application Scaling";
      this.scaleItem.Id = 33;
      this.scaleItem.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.scaleDefault),
            new DevExpress.XtraBars.LinkPersistInfo(this.scaleMedium),
            new DevExpress.XtraBars.LinkPersistInfo(this.scaleLarge),
            new DevExpress.XtraBars.LinkPersistInfo(this.scaleExtraLarge)});
      this.scaleItem.Name = "scaleItem";
      this.scaleItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
      tipScalingTitle.Text = "Application Scaling";
      tipScalingContent.LeftIndent = 6;
      tipScalingContent.Text = "Changes the font size used within the accounting application.";
      tipScaling.Items.Add(tipScalingTitle);
      tipScaling.Items.Add(tipScalingContent);
      this.scaleItem.SuperTip = tipScaling;
      this.scaleItem.Popup += new System.EventHandler(this.OnScaleItemPopup);
      // 
      // scaleDefault
      // 
      this.scaleDefault.Caption = "Default";
      this.scaleDefault.Id = 34;
      this.scaleDefault.Name = "scaleDefault";
      this.scaleDefault.Tag = "0";
      this.scaleDefault.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.OnScaleItemClick);
      // 
      // scaleMedium
      // 
      this.scaleMedium.Caption = "Medium";
      this.scaleMedium.Id = 35;
      this.scaleMedium.Name = "scaleMedium";
      this.scaleMedium.Tag = "1";
      this.scaleMedium.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.OnScaleItemClick);
      // 
      // scaleLarge
      // 
      this.scaleLarge.Caption = "Large";
      this.scaleLarge.Id = 36;
      this.scaleLarge.Name = "scaleLarge";
      this.scaleLarge.Tag = "2";
      this.scaleLarge.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.OnScaleItemClick);
      // 
      // scaleExtraLarge
      // 
      this.scaleExtraLarge.Caption = "Extra Large";
      this.scaleExtraLarge.Id = 37;
      this.scaleExtraLarge.Name = "scaleExtraLarge";
      this.scaleExtraLarge.Tag = "3";
      this.scaleExtraLarge.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.OnScaleItemClick);
      // 
      // openBrowserItem
      // 
      this.openBrowserItem.Caption = "Open in new window";
      this.openBrowserItem.Id = 38;
      this.openBrowserItem.Name = "openBrowserItem";
      this.openBrowserItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.OpenBrowserItemClick);
      // 
      // editWebItem
      // 
      this.editWebItem.Caption = "Edit Web Content";
      this.editWebItem.CategoryGuid = new System.Guid("6ffddb2b-9015-4d97-a4c1-91613e0ef537");
      this.editWebItem.Id = 39;
      this.editWebItem.Name = "editWebItem";
      this.editWebItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
      tipWebItemTitle.Text = "Edit Web Content";
      tipWebItemContent.LeftIndent = 6;
      tipWebItemContent.Text = "Opens the Web Content dialog and allows for modification of the user based links" +
    ".";
      tipWebItem.Items.Add(tipWebItemTitle);
      tipWebItem.Items.Add(tipWebItemContent);
      this.editWebItem.SuperTip = tipWebItem;
      this.editWebItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.OnWebItemClick);
      // 
      // closeTabItem
      // 
      this.closeTabItem.Caption = "Close tab";
      this.closeTabItem.Id = 40;
      this.closeTabItem.Name = "closeTabItem";
      this.closeTabItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.CloseTabClick);
      // 
      // closeOtherTabItem
      // 
      this.closeOtherTabItem.Caption = "Close all other tabs";
      this.closeOtherTabItem.Id = 41;
      this.closeOtherTabItem.Name = "closeOtherTabItem";
      this.closeOtherTabItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.CloseOtherTabsClick);
      // 
      // addShortcutItem
      // 
      this.addShortcutItem.Caption = "Insert Shortcut";
      this.addShortcutItem.Id = 42;
      this.addShortcutItem.Name = "addShortcutItem";
      this.addShortcutItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.AddShortcutItemClick);
      // 
      // editWebContent
      // 
      this.editWebContent.Caption = "Edit Web Content";
      this.editWebContent.Id = 43;
      this.editWebContent.Name = "editWebContent";
      this.editWebContent.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.OnWebItemClick);
      // 
      // toolBarItem
      // 
      this.toolBarItem.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
      this.toolBarItem.Caption = "Toolbar Mode";
      this.toolBarItem.Id = 44;
      this.toolBarItem.Name = "toolBarItem";
      this.toolBarItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
      tipToolBarTitle.Text = "Toolbar Mode";
      tipToolBarContent.LeftIndent = 6;
      tipToolBarContent.Text = "Toggles the Toolbar Mode for the launcher.";
      tipToolBar.Items.Add(tipToolBarTitle);
      tipToolBar.Items.Add(tipToolBarContent);
      this.toolBarItem.SuperTip = tipToolBar;
      this.toolBarItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.OnToolBarItemClick);
      // 
      // showWebContentItem
      // 
      this.showWebContentItem.BindableChecked = true;
      this.showWebContentItem.Caption = "Show Web Content in the Ribbon";
      this.showWebContentItem.CategoryGuid = new System.Guid("6ffddb2b-9015-4d97-a4c1-91613e0ef537");
      this.showWebContentItem.Checked = true;
      this.showWebContentItem.Id = 1;
      this.showWebContentItem.Name = "showWebContentItem";
      this.showWebContentItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ShowWebContentClick);
      // 
      // showQATBelow
      // 
      this.showQATBelow.Caption = "Show Quick Access Toolbar Below the Ribbon";
      this.showQATBelow.Id = 2;
      this.showQATBelow.Name = "showQATBelow";
      this.showQATBelow.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
      this.showQATBelow.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.OnShowQATBelow);
      // 
      // ribbonMinimize
      // 
      this.ribbonMinimize.Caption = "Minimize the Ribbon";
      this.ribbonMinimize.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText;
      this.ribbonMinimize.Id = 3;
      this.ribbonMinimize.Name = "ribbonMinimize";
      this.ribbonMinimize.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.OnMinimizeRibbon);
      // 
      // showQATAbove
      // 
      this.showQATAbove.Caption = "Show Quick Access Toolbar Above the Ribbon";
      this.showQATAbove.Id = 4;
      this.showQATAbove.Name = "showQATAbove";
      this.showQATAbove.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
      this.showQATAbove.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.OnShowQATAbove);
      // 
      // editContent
      // 
      this.editContent.Caption = "Edit";
      this.editContent.Id = 8;
      this.editContent.Name = "editContent";
      this.editContent.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.EditItemClick);
      // 
      // runInIE
      // 
      this.runInIE.Caption = "Reload in Internet Explorer Mode";
      this.runInIE.Id = 9;
      this.runInIE.Name = "runInIE";
      this.runInIE.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ReloadInIEClick);
      // 
      // cbUseIEMode
      // 
      this.cbUseIEMode.Caption = "Use Internet Explorer mode";
      this.cbUseIEMode.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText;
      this.cbUseIEMode.Id = 10;
      this.cbUseIEMode.Name = "cbUseIEMode";
      this.cbUseIEMode.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.UseIEModeClick);
      // 
      // cbDefaultContextMenus
      // 
      this.cbDefaultContextMenus.Caption = "Use default context menus";
      this.cbDefaultContextMenus.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText;
      this.cbDefaultContextMenus.Id = 11;
      this.cbDefaultContextMenus.Name = "cbDefaultContextMenus";
      this.cbDefaultContextMenus.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.UseDefaultContextMenus);
      // 
      // showRecentItem
      // 
      this.showRecentItem.BindableChecked = true;
      this.showRecentItem.Caption = "Show Recent in the Ribbon";
      this.showRecentItem.CategoryGuid = new System.Guid("6ffddb2b-9015-4d97-a4c1-91613e0ef537");
      this.showRecentItem.Checked = true;
      this.showRecentItem.Id = 13;
      this.showRecentItem.Name = "showRecentItem";
      this.showRecentItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ShowRecentClick);
      // 
      // recentItems
      // 
      this.recentItems.AutoFillWidthInMenu = DevExpress.Utils.DefaultBoolean.True;
      this.recentItems.CategoryGuid = new System.Guid("6ffddb2b-9015-4d97-a4c1-91613e0ef537");
      this.recentItems.CausesValidation = true;
      this.recentItems.Edit = this.repositoryItemSpinEdit1;
      this.recentItems.EditValue = "12";
      this.recentItems.EditWidth = 100;
      this.recentItems.Id = 14;
      this.recentItems.Name = "recentItems";
      this.recentItems.EditValueChanged += new System.EventHandler(this.OnRecentItemsChanged);
      // 
      // repositoryItemSpinEdit1
      // 
      this.repositoryItemSpinEdit1.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
      this.repositoryItemSpinEdit1.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
      this.repositoryItemSpinEdit1.IsFloatValue = false;
      this.repositoryItemSpinEdit1.Mask.EditMask = "N00";
      this.repositoryItemSpinEdit1.MaxValue = new decimal(new int[] {
            100,
            0,
            0,
            0});
      this.repositoryItemSpinEdit1.MinValue = new decimal(new int[] {
            1,
            0,
            0,
            0});
      this.repositoryItemSpinEdit1.Name = "repositoryItemSpinEdit1";
      this.repositoryItemSpinEdit1.SpinStyle = DevExpress.XtraEditors.Controls.SpinStyles.Horizontal;
      // 
      // recentLabel
      // 
      this.recentLabel.Caption = "Recent items to show";
      this.recentLabel.CategoryGuid = new System.Guid("6ffddb2b-9015-4d97-a4c1-91613e0ef537");
      this.recentLabel.Id = 15;
      this.recentLabel.Name = "recentLabel";
      // 
      // barButtonItem2
      // 
      this.barButtonItem2.Caption = "barButtonItem2";
      this.barButtonItem2.Id = 16;
      this.barButtonItem2.Name = "barButtonItem2";
      // 
      // barSubItem1
      // 
      this.barSubItem1.Caption = "Insert Link";
      this.barSubItem1.Id = 18;
      this.barSubItem1.Name = "barSubItem1";
      // 
      // addLinkItem
      // 
      this.addLinkItem.Caption = "Insert Link";
      this.addLinkItem.Id = 19;
      this.addLinkItem.Name = "addLinkItem";
      this.addLinkItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.AddLinkItemClick);
      // 
      // rpHome
      // 
      this.rpHome.KeyTip = "HO";
      this.rpHome.Name = "rpHome";
      this.rpHome.Text = "Home";
      // 
      // rpWebContent
      // 
      this.rpWebContent.Name = "rpWebContent";
      this.rpWebContent.Text = "Web Content";
      // 
      // rpModules
      // 
      this.rpModules.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.rpgActions});
      this.rpModules.KeyTip = "M";
      this.rpModules.Name = "rpModules";
      this.rpModules.Text = "Modules";
      // 
      // rpgActions
      // 
      this.rpgActions.AllowTextClipping = false;
      this.rpgActions.CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.False;
      this.rpgActions.ItemLinks.Add(this.changeModule);
      this.rpgActions.ItemLinks.Add(this.changeSecondary);
      this.rpgActions.KeyTip = "CH";
      this.rpgActions.Name = "rpgActions";
      this.rpgActions.Text = "Actions";
      // 
      // rpFavorites
      // 
      this.rpFavorites.Name = "rpFavorites";
      this.rpFavorites.Text = "Favorites";
      // 
      // rpRecent
      // 
      this.rpRecent.KeyTip = "R";
      this.rpRecent.Name = "rpRecent";
      this.rpRecent.Text = "Recent";
      // 
      // rpView
      // 
      this.rpView.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.skinsRibbonPageGroup,
            this.rpgLayout,
            this.rpgWebContent,
            this.rpgRecent,
            this.rpArrangement});
      this.rpView.KeyTip = "V";
      this.rpView.Name = "rpView";
      this.rpView.Text = "View";
      // 
      // skinsRibbonPageGroup
      // 
      this.skinsRibbonPageGroup.CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.False;
      this.skinsRibbonPageGroup.ItemLinks.Add(this.rgbiSkins);
      this.skinsRibbonPageGroup.ItemLinks.Add(this.scaleItem);
      this.skinsRibbonPageGroup.KeyTip = "SK";
      this.skinsRibbonPageGroup.Name = "skinsRibbonPageGroup";
      this.skinsRibbonPageGroup.Text = "Visual";
      // 
      // rpgLayout
      // 
      this.rpgLayout.CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.False;
      this.rpgLayout.ItemLinks.Add(this.navPaneItem);
      this.rpgLayout.ItemLinks.Add(this.statusBarItem);
      this.rpgLayout.ItemLinks.Add(this.toolBarItem);
      this.rpgLayout.Name = "rpgLayout";
      this.rpgLayout.Text = "Layout";
      // 
      // rpgWebContent
      // 
      this.rpgWebContent.AllowTextClipping = false;
      this.rpgWebContent.CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.False;
      this.rpgWebContent.ItemLinks.Add(this.editWebItem);
      this.rpgWebContent.ItemLinks.Add(this.cbUseIEMode);
      this.rpgWebContent.ItemLinks.Add(this.cbDefaultContextMenus);
      this.rpgWebContent.Name = "rpgWebContent";
      this.rpgWebContent.State = DevExpress.XtraBars.Ribbon.RibbonPageGroupState.Expanded;
      this.rpgWebContent.Text = "Web Content";
      // 
      // rpgRecent
      // 
      this.rpgRecent.AllowTextClipping = false;
      this.rpgRecent.CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.False;
      this.rpgRecent.ItemLinks.Add(this.recentLabel);
      this.rpgRecent.ItemLinks.Add(this.recentItems);
      this.rpgRecent.Name = "rpgRecent";
      this.rpgRecent.State = DevExpress.XtraBars.Ribbon.RibbonPageGroupState.Expanded;
      this.rpgRecent.Text = "Recent";
      // 
      // rpArrangement
      // 
      this.rpArrangement.CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.False;
      this.rpArrangement.ItemLinks.Add(this.cbSortModules);
      this.rpArrangement.ItemLinks.Add(this.cbSortMenus);
      this.rpArrangement.ItemLinks.Add(this.cbSortTasks);
      this.rpArrangement.Name = "rpArrangement";
      this.rpArrangement.Text = "Item Arrangement";
      // 
      // rpHelp
      // 
      this.rpHelp.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.rpgHelp,
            this.rpgAbout});
      this.rpHelp.KeyTip = "HE";
      this.rpHelp.Name = "rpHelp";
      this.rpHelp.Text = "Help";
      // 
      // rpgHelp
      // 
      this.rpgHelp.CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.False;
      this.rpgHelp.ItemLinks.Add(this.helpItem, "HL");
      this.rpgHelp.KeyTip = "HE";
      this.rpgHelp.Name = "rpgHelp";
      this.rpgHelp.Text = "Documentation";
      // 
      // rpgAbout
      // 
      this.rpgAbout.CaptionButtonVisible = DevExpress.Utils.DefaultBoolean.False;
      this.rpgAbout.ItemLinks.Add(this.aboutItem);
      this.rpgAbout.Name = "rpgAbout";
      this.rpgAbout.Text = "About";
      // 
      // statusBar
      // 
      this.statusBar.AccessibleName = "StatusBar";
      this.statusBar.Cursor = System.Windows.Forms.Cursors.Default;
      this.statusBar.ItemLinks.Add(this.statusCompany);
      this.statusBar.ItemLinks.Add(this.statusModule, true);
      this.statusBar.ItemLinks.Add(this.statusUser, true);
      this.statusBar.ItemLinks.Add(this.statusDate, true);
      this.statusBar.Location = new System.Drawing.Point(0, 811);
      this.statusBar.Name = "statusBar";
      this.statusBar.Ribbon = this.ribbonControl;
      this.statusBar.Size = new System.Drawing.Size(1248, 24);
      // 
      // tabWeb
      // 
      this.tabWeb.AllowDrop = true;
      this.tabWeb.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
      this.tabWeb.BorderStylePage = DevExpress.XtraEditors.Controls.BorderStyles.Simple;
      this.tabWeb.ClosePageButtonShowMode = DevExpress.XtraTab.ClosePageButtonShowMode.InAllTabPageHeaders;
      tipBackwardTitle.Text = "Back";
      tipBackwardContent.LeftIndent = 6;
      tipBackwardContent.Text = "Navigate back.";
      tipBackward.Items.Add(tipBackwardTitle);
      tipBackward.Items.Add(tipBackwardContent);
      tipForwardTitle.Text = "Forward";
      tipForwardContent.LeftIndent = 6;
      tipForwardContent.Text = "Navigate forward.";
      tipForward.Items.Add(tipForwardTitle);
      tipForward.Items.Add(tipForwardContent);
      this.tabWeb.CustomHeaderButtons.AddRange(new DevExpress.XtraTab.Buttons.CustomHeaderButton[] {
            new DevExpress.XtraTab.Buttons.CustomHeaderButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "Back", -1, false, true, backwardButtonImageOptions, backwardAppearance, "", null, tipBackward),
            new DevExpress.XtraTab.Buttons.CustomHeaderButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "Forward", -1, false, true, forwardButtonImageOptions, forwardAppearance, "", null, tipForward)});
      this.tabWeb.Dock = System.Windows.Forms.DockStyle.Fill;
      this.tabWeb.HeaderAutoFill = DevExpress.Utils.DefaultBoolean.False;
      this.tabWeb.HeaderButtons = DevExpress.XtraTab.TabButtons.Prev | DevExpress.XtraTab.TabButtons.Next | DevExpress.XtraTab.TabButtons.Close;
      this.tabWeb.HeaderButtonsShowMode = DevExpress.XtraTab.TabButtonShowMode.Always;
      this.tabWeb.Images = this.ImageCollection;
      this.tabWeb.Location = new System.Drawing.Point(0, 0);
      this.tabWeb.Margin = new System.Windows.Forms.Padding(0);
      this.tabWeb.Name = "tabWeb";
      this.tabWeb.PageImagePosition = DevExpress.XtraTab.TabPageImagePosition.Near;
      this.ribbonControl.SetPopupContextMenu(this.tabWeb, this.pmWeb);
      this.tabWeb.ShowHeaderFocus = DevExpress.Utils.DefaultBoolean.False;
      this.tabWeb.ShowTabHeader = DevExpress.Utils.DefaultBoolean.True;
      this.tabWeb.Size = new System.Drawing.Size(706, 637);
      this.tabWeb.TabIndex = 1;
      this.tabWeb.CloseButtonClick += new System.EventHandler(this.TabCloseButtonClick);
      // 
      // pmWeb
      // 
      this.pmWeb.ItemLinks.Add(this.closeTabItem);
      this.pmWeb.ItemLinks.Add(this.closeOtherTabItem);
      this.pmWeb.ItemLinks.Add(this.openBrowserItem, true);
      this.pmWeb.ItemLinks.Add(this.runInIE, true);
      this.pmWeb.Name = "pmWeb";
      this.pmWeb.Ribbon = this.ribbonControl;
      this.pmWeb.BeforePopup += new System.ComponentModel.CancelEventHandler(this.WebOnBeforePopup);
      // 
      // ttcMain
      // 
      this.ttcMain.DefaultController.AllowHtmlText = true;
      this.ttcMain.DefaultController.KeepWhileHovered = true;
      this.ttcMain.DefaultController.BeforeShow += new DevExpress.Utils.ToolTipControllerBeforeShowEventHandler(this.OnToolTipBeforeShow);
      this.ttcMain.DefaultController.HyperlinkClick += new DevExpress.Utils.HyperlinkClickEventHandler(this.OnHyperlinkClick);
      // 
      // pmRibbon
      // 
      this.pmRibbon.ItemLinks.Add(this.showQATBelow);
      this.pmRibbon.ItemLinks.Add(this.showQATAbove);
      this.pmRibbon.ItemLinks.Add(this.ribbonMinimize);
      this.pmRibbon.ItemLinks.Add(this.showFavoriteItem, true);
      this.pmRibbon.ItemLinks.Add(this.showWebContentItem);
      this.pmRibbon.ItemLinks.Add(this.showRecentItem);
      this.pmRibbon.Name = "pmRibbon";
      this.pmRibbon.Ribbon = this.ribbonControl;
      // 
      // pmMain
      // 
      this.pmMain.ItemLinks.Add(this.openItem);
      this.pmMain.ItemLinks.Add(this.editContent);
      this.pmMain.ItemLinks.Add(this.openWithItem, true);
      this.pmMain.ItemLinks.Add(this.addItem, true);
      this.pmMain.ItemLinks.Add(this.editWebContent, true);
      this.pmMain.ItemLinks.Add(this.addFolderItem, true);
      this.pmMain.ItemLinks.Add(this.addShortcutItem);
      this.pmMain.ItemLinks.Add(this.addLinkItem);
      this.pmMain.ItemLinks.Add(this.addSeparatorItem);
      this.pmMain.ItemLinks.Add(this.deleteItem, true);
      this.pmMain.ItemLinks.Add(this.renameItem);
      this.pmMain.Name = "pmMain";
      this.pmMain.Ribbon = this.ribbonControl;
      this.pmMain.ShowCaption = true;
      // 
      // pmGroups
      // 
      this.pmGroups.ItemLinks.Add(this.collapseItem);
      this.pmGroups.ItemLinks.Add(this.expandItem);
      this.pmGroups.Name = "pmGroups";
      this.pmGroups.Ribbon = this.ribbonControl;
      // 
      // tmrReady
      // 
      this.tmrReady.Interval = 1000;
      this.tmrReady.Tick += new System.EventHandler(this.OnReadyTimer);
      // 
      // MainForm
      // 
      this.AccessibleName = "LauncherWindow";
      this.ttcMain.SetAllowHtmlText(this, DevExpress.Utils.DefaultBoolean.Default);
      this.Appearance.Options.UseFont = true;
      this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 17F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(1248, 835);
      this.Controls.Add(this.splitMain);
      this.Controls.Add(this.statusBar);
      this.Controls.Add(this.ribbonControl);
      this.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("MainForm.IconOptions.Icon")));
      this.Name = "MainForm";
      this.Ribbon = this.ribbonControl;
      this.RibbonVisibility = DevExpress.XtraBars.Ribbon.RibbonVisibility.Hidden;
      this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
      this.StatusBar = this.statusBar;
      this.Text = "Sage 100";
      this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.OnFormClosing);
      this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.OnFormClosed);
      this.Load += new System.EventHandler(this.OnFormLoad);
      this.Shown += new System.EventHandler(this.OnFormShow);
      ((System.ComponentModel.ISupportInitialize)(this.splitMain.Panel1)).EndInit();
      this.splitMain.Panel1.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.splitMain.Panel2)).EndInit();
      this.splitMain.Panel2.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.splitMain)).EndInit();
      this.splitMain.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.navMain)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.ImageCollectionLarge)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.ImageCollection)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.splitContainer.Panel1)).EndInit();
      this.splitContainer.Panel1.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.splitContainer.Panel2)).EndInit();
      this.splitContainer.Panel2.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.splitContainer)).EndInit();
      this.splitContainer.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.pnlChild)).EndInit();
      this.pnlChild.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.navChild)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.searchTasks.Properties)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.ribbonControl)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.pmFile)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.barAndDockingController)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.repositoryItemSpinEdit1)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.tabWeb)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.pmWeb)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.pmRibbon)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.pmMain)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.pmGroups)).EndInit();
      this.ResumeLayout(false);
      this.PerformLayout();
    }
  }
}

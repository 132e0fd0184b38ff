// Stand-in for DevExpress.XtraBars' ribbon (DevExpress WinForms). RibbonControl shows a strip of
// page tabs (with the File button that opens the application menu, the quick access toolbar and
// the page-header items) above a tool strip with the selected page's groups; a click on an item
// raises its ItemClick. RibbonStatusBar is a strip of links; RibbonForm is a Form.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;
using DevExpress.Utils;
using DevExpress.Utils.Menu;
using DevExpress.XtraBars.Ribbon.ViewInfo;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraBars.Ribbon
{
    [Flags]
    public enum RibbonItemStyles { Default = 0, Large = 1, SmallWithText = 2, SmallWithoutText = 4, All = 7 }

    public enum RibbonControlStyle { Default, Office2007, Office2010, Office2013, Office2019, Office }

    public enum RibbonQuickAccessToolbarLocation { Default, Above, Below, Hidden }

    public enum RibbonVisibility { Auto, Visible, Hidden }

    public enum RibbonPageGroupState { Auto, Expanded, Collapsed }

    public enum RibbonControlScreenMode { Normal, FullScreen }

    public class RibbonPageGroup : Component
    {
        private bool _visible = true;

        public RibbonPageGroup()
        {
            ItemLinks.Changed += (s, e) => Page?.OnChanged();
        }

        public RibbonPageGroup(string text) : this() { Text = text; }

        public string Text { get; set; }
        public string Name { get; set; }
        public string KeyTip { get; set; }
        public bool ShowCaptionButton { get; set; } = true;
        public DefaultBoolean CaptionButtonVisible { get; set; }
        public bool AllowTextClipping { get; set; } = true;
        public bool AllowMinimize { get; set; } = true;
        public RibbonPageGroupState State { get; set; }
        public object Tag { get; set; }
        public RibbonPage Page { get; internal set; }
        public BarItemLinkCollection ItemLinks { get; } = new BarItemLinkCollection();

        public bool Visible { get => _visible; set { _visible = value; Page?.OnChanged(); } }
    }

    public class RibbonPageGroupCollection : IEnumerable<RibbonPageGroup>
    {
        private readonly RibbonPage _page;
        private readonly List<RibbonPageGroup> _groups = new List<RibbonPageGroup>();

        internal RibbonPageGroupCollection(RibbonPage page) { _page = page; }

        public int Count => _groups.Count;
        public RibbonPageGroup this[int index] => _groups[index];

        public int Add(RibbonPageGroup group)
        {
            Insert(_groups.Count, group);
            return _groups.Count - 1;
        }

        public void AddRange(RibbonPageGroup[] groups)
        {
            foreach (var group in groups) Add(group);
        }

        public void Insert(int index, RibbonPageGroup group)
        {
            group.Page = _page;
            _groups.Insert(Math.Min(Math.Max(index, 0), _groups.Count), group);
            _page.OnChanged();
        }

        public void Remove(RibbonPageGroup group)
        {
            if (_groups.Remove(group)) group.Page = null;
            _page.OnChanged();
        }

        public void Clear()
        {
            foreach (var group in _groups) group.Page = null;
            _groups.Clear();
            _page.OnChanged();
        }

        public IEnumerator<RibbonPageGroup> GetEnumerator() => _groups.ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class RibbonPage : Component
    {
        private string _text;
        private bool _visible = true;

        public RibbonPage()
        {
            Groups = new RibbonPageGroupCollection(this);
        }

        public RibbonPage(string text) : this() { _text = text; }

        public string Text { get => _text; set { _text = value; OnChanged(); } }
        public string Name { get; set; }
        public string KeyTip { get; set; }
        public object Tag { get; set; }
        public bool Visible { get => _visible; set { _visible = value; OnChanged(); } }
        public RibbonPageGroupCollection Groups { get; }
        public RibbonControl Ribbon { get; internal set; }

        /// <summary>The page's place among the ribbon's pages.</summary>
        public int PageIndex => Ribbon?.Pages.IndexOf(this) ?? -1;

        internal void OnChanged() => Ribbon?.Invalidate(this);
    }

    public class RibbonPageCollection : IEnumerable<RibbonPage>
    {
        private readonly RibbonControl _ribbon;
        private readonly List<RibbonPage> _pages = new List<RibbonPage>();

        internal RibbonPageCollection(RibbonControl ribbon) { _ribbon = ribbon; }

        public int Count => _pages.Count;
        public RibbonPage this[int index] => _pages[index];
        public int IndexOf(RibbonPage page) => _pages.IndexOf(page);

        public void Add(RibbonPage page)
        {
            page.Ribbon = _ribbon;
            _pages.Add(page);
            _ribbon.Invalidate(null);
        }

        public void AddRange(RibbonPage[] pages)
        {
            foreach (var page in pages) Add(page);
        }

        public void Remove(RibbonPage page)
        {
            _pages.Remove(page);
            _ribbon.Invalidate(null);
        }

        public IEnumerator<RibbonPage> GetEnumerator() => _pages.ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>The ribbon's items, which it owns and numbers.</summary>
    public class RibbonBarItems : IEnumerable<BarItem>
    {
        private readonly RibbonControl _ribbon;
        private readonly List<BarItem> _items = new List<BarItem>();

        internal RibbonBarItems(RibbonControl ribbon) { _ribbon = ribbon; }

        public int Count => _items.Count;
        public BarItem this[int index] => _items[index];

        public void Add(BarItem item)
        {
            if (_items.Contains(item)) return;
            item.Ribbon = _ribbon;
            if (item.Id < 0) item.Id = _ribbon.GetNewItemId();
            _items.Add(item);
        }

        public void AddRange(BarItem[] items)
        {
            foreach (var item in items) Add(item);
        }

        public void Remove(BarItem item)
        {
            if (_items.Remove(item)) item.Ribbon = null;
        }

        public bool Contains(BarItem item) => _items.Contains(item);

        public BarItem FindById(int id) => _items.FirstOrDefault(i => i.Id == id);

        public IEnumerator<BarItem> GetEnumerator() => _items.ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>The quick access toolbar; its layout is the ids of its items, kept in an XML file.</summary>
    public class RibbonQuickAccessToolbar
    {
        private readonly RibbonControl _ribbon;

        internal RibbonQuickAccessToolbar(RibbonControl ribbon)
        {
            _ribbon = ribbon;
            ItemLinks.Changed += (s, e) => _ribbon.Invalidate(null);
        }

        public BarItemLinkCollection ItemLinks { get; } = new BarItemLinkCollection();
        public bool ShowCustomizeItem { get; set; } = true;

        public void SaveLayoutToXml(string fileName)
        {
            new XElement("QuickAccessToolbar",
                ItemLinks.Select(l => new XElement("Item", new XAttribute("Id", l.Item.Id), new XAttribute("BeginGroup", l.BeginGroup))))
                .Save(fileName);
        }

        public void RestoreLayoutFromXml(string fileName)
        {
            var root = XElement.Load(fileName);
            ItemLinks.Clear();
            foreach (var element in root.Elements("Item"))
            {
                var item = _ribbon.Items.FindById((int)element.Attribute("Id"));
                if (item != null) ItemLinks.Add(item).BeginGroup = (bool?)element.Attribute("BeginGroup") ?? false;
            }
        }
    }

    public class RibbonCustomizationMenuEventArgs : EventArgs
    {
        internal RibbonCustomizationMenuEventArgs(PopupMenu menu, BarItemLink link)
        {
            CustomizationMenu = menu;
            Link = link;
        }

        public PopupMenu CustomizationMenu { get; }
        public BarItemLink Link { get; }
        public bool ShowCustomizationMenu { get; set; } = true;
    }

    public delegate void RibbonCustomizationMenuEventHandler(object sender, RibbonCustomizationMenuEventArgs e);

    public class ScreenModeChangedEventArgs : EventArgs
    {
        public ScreenModeChangedEventArgs(RibbonControlScreenMode mode) { ScreenMode = mode; }
        public RibbonControlScreenMode ScreenMode { get; }
    }

    public delegate void RibbonScreenModeChangedEventHandler(object sender, ScreenModeChangedEventArgs e);

    public class KeyTipManager
    {
        public bool Show { get; private set; }
        public void HideKeyTips() => Show = false;
        public void ShowKeyTips() => Show = true;
    }

    public class RibbonControl : Control, ISupportInitialize, IDXMenuManager
    {
        private readonly ToolStrip _pageStrip = new ToolStrip { GripStyle = ToolStripGripStyle.Hidden, Dock = DockStyle.Top, RenderMode = ToolStripRenderMode.System };
        private readonly ToolStrip _itemStrip = new ToolStrip { GripStyle = ToolStripGripStyle.Hidden, Dock = DockStyle.Top, ImageScalingSize = new Size(32, 32) };
        private readonly ToolStrip _toolbarStrip = new ToolStrip { GripStyle = ToolStripGripStyle.Hidden, Dock = DockStyle.Top, Visible = false };
        private readonly Dictionary<Control, PopupMenu> _contextMenus = new Dictionary<Control, PopupMenu>();
        private RibbonPage _selectedPage;
        private bool _minimized;
        private bool _toolbarShown;
        private bool _pending;
        private int _maxItemId;
        private RibbonQuickAccessToolbarLocation _toolbarLocation;
        private PopupMenu _customizationMenu;
        private BarItemLink _customizationLink;

        public RibbonControl()
        {
            Items = new RibbonBarItems(this);
            Pages = new RibbonPageCollection(this);
            Toolbar = new RibbonQuickAccessToolbar(this);
            Manager = new BarManager(this);
            ExpandCollapseItem = new BarButtonItem { Caption = "Minimize the Ribbon" };
            ExpandCollapseItem.ItemClick += (s, e) => Minimized = !Minimized;
            PageHeaderItemLinks.Changed += (s, e) => Invalidate(null);
            Dock = DockStyle.Top;
            Controls.Add(_itemStrip);
            Controls.Add(_toolbarStrip);
            Controls.Add(_pageStrip);
            _itemStrip.MouseUp += (s, e) => OnMouseUp(new MouseEventArgs(e.Button, e.Clicks, e.X, e.Y + _itemStrip.Top, e.Delta));
            _pageStrip.MouseUp += (s, e) => OnMouseUp(new MouseEventArgs(e.Button, e.Clicks, e.X, e.Y + _pageStrip.Top, e.Delta));
            _itemStrip.SizeChanged += (s, e) => UpdateHeight();
            Rebuild();
        }

        public RibbonBarItems Items { get; }
        public RibbonPageCollection Pages { get; }
        public RibbonQuickAccessToolbar Toolbar { get; }
        public BarManager Manager { get; }
        public BarButtonItem ExpandCollapseItem { get; }
        public BarItemLinkCollection PageHeaderItemLinks { get; } = new BarItemLinkCollection();
        public RepositoryItemCollection RepositoryItems { get; } = new RepositoryItemCollection();
        public KeyTipManager KeyTipManager { get; } = new KeyTipManager();
        public object Images { get; set; }
        public object LargeImages { get; set; }
        public PopupMenu ApplicationButtonDropDownControl { get; set; }
        public string ApplicationButtonText { get; set; }
        public BarAndDockingController Controller { get; set; }
        public RibbonStatusBar StatusBar { get; set; }
        public RibbonControlStyle RibbonStyle { get; set; }
        public bool AllowMdiChildButtons { get; set; }
        public DefaultBoolean ShowDisplayOptionsMenuButton { get; set; }
        public DefaultBoolean ShowExpandCollapseButton { get; set; }
        public DefaultBoolean ShowPageHeadersInFormCaption { get; set; }
        public bool ShowApplicationButton { get; set; } = true;
        public RibbonControlScreenMode ScreenMode { get; private set; }

        public int MaxItemId
        {
            get => _maxItemId;
            set => _maxItemId = value;
        }

        public RibbonPage SelectedPage
        {
            get => _selectedPage ?? Pages.FirstOrDefault(p => p.Visible);
            set
            {
                if (_selectedPage == value) return;
                _selectedPage = value;
                Rebuild();
                SelectedPageChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public bool Minimized
        {
            get => _minimized;
            set
            {
                if (_minimized == value) return;
                _minimized = value;
                _itemStrip.Visible = !value;
                UpdateHeight();
                MinimizedChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public RibbonQuickAccessToolbarLocation ToolbarLocation
        {
            get => _toolbarLocation;
            set { _toolbarLocation = value; Rebuild(); }
        }

        public event ItemClickEventHandler ItemClick;
        public event EventHandler SelectedPageChanged;
        public event EventHandler MinimizedChanged;
        public event RibbonCustomizationMenuEventHandler ShowCustomizationMenu;
        public event RibbonScreenModeChangedEventHandler ScreenModeChanged;

        internal int GetNewItemId() => ++_maxItemId;

        internal void RaiseItemClick(ItemClickEventArgs e) => ItemClick?.Invoke(this, e);

        /// <summary>Shows a popup menu on a right click on the control.</summary>
        public void SetPopupContextMenu(Control control, PopupMenu menu)
        {
            if (_contextMenus.ContainsKey(control))
            {
                _contextMenus[control] = menu;
                return;
            }
            _contextMenus[control] = menu;
            control.MouseUp += (s, e) =>
            {
                if (e.Button == MouseButtons.Right && _contextMenus.TryGetValue(control, out var popup) && popup != null)
                    popup.ShowPopup(control.PointToScreen(e.Location));
            };
        }

        public PopupMenu GetPopupContextMenu(Control control) => _contextMenus.TryGetValue(control, out var menu) ? menu : null;

        public void BeginInit() { }

        public void EndInit() => Rebuild();

        /// <summary>Lays the strips out again now.</summary>
        public void UpdateViewInfo()
        {
            _pending = false;
            Rebuild();
        }

        public void Refresh(bool all) => Rebuild();

        public RibbonHitInfo CalcHitInfo(Point point)
        {
            var info = new RibbonHitInfo { HitPoint = point };
            foreach (var strip in new[] { _pageStrip, _toolbarStrip, _itemStrip })
            {
                if (!strip.Visible || !strip.Bounds.Contains(point)) continue;
                var stripItem = strip.GetItemAt(new Point(point.X - strip.Left, point.Y - strip.Top));
                if (stripItem?.Tag is BarItemLink link)
                {
                    info.Item = link;
                    info.HitTest = RibbonHitTest.Item;
                }
                else if (stripItem?.Tag is RibbonPage page)
                {
                    info.Page = page;
                    info.HitTest = RibbonHitTest.PageHeader;
                }
            }
            return info;
        }

        /// <summary>Builds the strips again the next time the control is idle.</summary>
        internal void Invalidate(RibbonPage page)
        {
            if (page != null && page != SelectedPage) return;
            if (!IsHandleCreated)
            {
                Rebuild();
                return;
            }
            if (_pending) return;
            _pending = true;
            BeginInvoke((Action)(() =>
            {
                if (!_pending) return;
                _pending = false;
                Rebuild();
            }));
        }

        /// <summary>Right click on an item: the customization menu, which a handler may extend.</summary>
        internal void ShowItemCustomizationMenu(BarItemLink link)
        {
            if (_customizationMenu == null)
            {
                _customizationMenu = new PopupMenu { Ribbon = this };
                var addToToolbar = new BarButtonItem { Caption = "Add to Quick Access Toolbar" };
                addToToolbar.ItemClick += (s, e) =>
                {
                    if (_customizationLink is BarItemLink target && Toolbar.ItemLinks.All(l => l.Item != target.Item))
                        Toolbar.ItemLinks.Add(target.Item);
                };
                _customizationMenu.ItemLinks.Add(addToToolbar);
            }
            _customizationLink = link;
            var args = new RibbonCustomizationMenuEventArgs(_customizationMenu, link);
            ShowCustomizationMenu?.Invoke(this, args);
            if (args.ShowCustomizationMenu) _customizationMenu.ShowPopup(Cursor.Position);
        }

        private void Rebuild()
        {
            ClearStrip(_pageStrip);
            ClearStrip(_toolbarStrip);
            ClearStrip(_itemStrip);

            if (ShowApplicationButton && ApplicationButtonDropDownControl != null)
            {
                var file = new ToolStripButton(ApplicationButtonText ?? "File") { Font = new Font(Font, FontStyle.Bold) };
                file.Click += (s, e) => ApplicationButtonDropDownControl.ShowPopup(_pageStrip.PointToScreen(new Point(file.Bounds.Left, file.Bounds.Bottom)));
                _pageStrip.Items.Add(file);
            }

            var toolbarTarget = _toolbarLocation == RibbonQuickAccessToolbarLocation.Below ? _toolbarStrip.Items : _pageStrip.Items;
            if (Toolbar.ItemLinks.Count > 0)
            {
                StripBuilder.Fill(toolbarTarget, Toolbar.ItemLinks, this, false);
                if (toolbarTarget == _pageStrip.Items) _pageStrip.Items.Add(new ToolStripSeparator());
            }
            _toolbarStrip.Visible = _toolbarStrip.Items.Count > 0;
            _toolbarShown = _toolbarStrip.Items.Count > 0;

            var selected = SelectedPage;
            foreach (var page in Pages)
            {
                if (!page.Visible) continue;
                var tab = new ToolStripButton(page.Text) { Checked = page == selected, Tag = page, ToolTipText = page.KeyTip == null ? null : "Alt+" + page.KeyTip };
                tab.Click += (s, e) =>
                {
                    if (Minimized && page == SelectedPage) Minimized = false;
                    SelectedPage = page;
                };
                tab.DoubleClick += (s, e) => Minimized = !Minimized;
                _pageStrip.Items.Add(tab);
            }

            foreach (var link in PageHeaderItemLinks)
            {
                if (link.Item == null || !link.Visible) continue;
                var headerItem = StripBuilder.Create(link, this, false);
                headerItem.Alignment = ToolStripItemAlignment.Right;
                _pageStrip.Items.Add(headerItem);
            }

            if (selected != null)
            {
                foreach (var group in selected.Groups)
                {
                    if (!group.Visible || group.ItemLinks.Count == 0) continue;
                    if (_itemStrip.Items.Count > 0) _itemStrip.Items.Add(new ToolStripSeparator());
                    var before = _itemStrip.Items.Count;
                    StripBuilder.Fill(_itemStrip.Items, group.ItemLinks, this, false);
                    if (!string.IsNullOrEmpty(group.Text) && _itemStrip.Items.Count > before)
                        _itemStrip.Items[before].ToolTipText = (_itemStrip.Items[before].ToolTipText ?? string.Empty).Length == 0 ? group.Text : _itemStrip.Items[before].ToolTipText;
                }
            }
            UpdateHeight();
        }

        private static void ClearStrip(ToolStrip strip)
        {
            var items = strip.Items.Cast<ToolStripItem>().ToList();
            strip.Items.Clear();
            foreach (var item in items) item.Dispose();
        }

        private void UpdateHeight()
        {
            var height = _pageStrip.Height + (_toolbarShown ? _toolbarStrip.Height : 0) + (_minimized ? 0 : _itemStrip.Height);
            if (Height != height) Height = height;
        }
    }

    public class RibbonStatusBar : Control
    {
        private readonly ToolStrip _strip = new StatusStrip { Dock = DockStyle.Fill, SizingGrip = false };

        public RibbonStatusBar()
        {
            Dock = DockStyle.Bottom;
            Height = 24;
            Controls.Add(_strip);
            ItemLinks.Changed += (s, e) => Rebuild();
        }

        public BarItemLinkCollection ItemLinks { get; }
            = new BarItemLinkCollection();

        public RibbonControl Ribbon { get; set; }

        private void Rebuild()
        {
            var old = _strip.Items.Cast<ToolStripItem>().ToList();
            _strip.Items.Clear();
            foreach (var item in old) item.Dispose();
            StripBuilder.Fill(_strip.Items, ItemLinks, Ribbon, false);
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            Rebuild();
        }
    }

    public class RibbonForm : XtraForm
    {
        private RibbonControl _ribbon;

        public RibbonControl Ribbon
        {
            get => _ribbon;
            set => _ribbon = value;
        }

        public RibbonStatusBar StatusBar { get; set; }

        public RibbonVisibility RibbonVisibility { get; set; }

        public bool AllowFormGlass { get; set; }
    }
}

namespace DevExpress.XtraBars.Ribbon.ViewInfo
{
    public enum RibbonHitTest { None, Item, PageHeader, PageGroup, PageHeaderCategory }

    public class RibbonHitInfo
    {
        public RibbonHitTest HitTest { get; internal set; }
        public Point HitPoint { get; internal set; }
        public BarItemLink Item { get; internal set; }
        public RibbonPage Page { get; internal set; }
        public RibbonPageGroup PageGroup { get; internal set; }

        public bool InItem => HitTest == RibbonHitTest.Item;
        public bool InPage => HitTest == RibbonHitTest.PageHeader;
        public bool InPageGroup => HitTest == RibbonHitTest.PageGroup;
        public bool InPageCategory => HitTest == RibbonHitTest.PageHeaderCategory;
    }
}

// Stand-in for DevExpress.XtraBars (DevExpress WinForms): bar items and their links. An item is a
// command (caption, image, check state) that raises ItemClick; a link places it in a page group,
// a popup menu, a sub-menu or the status bar, and the owner shows it as a tool strip item.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraBars
{
    public enum BarItemVisibility { Always, Never, OnlyInCustomizing, OnlyInRuntime }

    public enum BarButtonStyle { Default, Check, DropDown, CheckDropDown }

    public enum CheckBoxVisibility { None, BeforeText, AfterText }

    public enum BarItemPaintStyle { Standard, Caption, CaptionGlyph, CaptionInMenu }

    public class ItemClickEventArgs : EventArgs
    {
        public ItemClickEventArgs(BarItem item, BarItemLink link)
        {
            Item = item;
            Link = link;
        }

        public BarItem Item { get; }
        public BarItemLink Link { get; }
    }

    public delegate void ItemClickEventHandler(object sender, ItemClickEventArgs e);

    public class BarItemImageOptions
    {
        internal event EventHandler Changed;
        private Image _image, _largeImage;
        private int _imageIndex = -1, _largeImageIndex = -1;

        public Image Image { get => _image; set { _image = value; Changed?.Invoke(this, EventArgs.Empty); } }
        public Image LargeImage { get => _largeImage; set { _largeImage = value; Changed?.Invoke(this, EventArgs.Empty); } }
        public int ImageIndex { get => _imageIndex; set { _imageIndex = value; Changed?.Invoke(this, EventArgs.Empty); } }
        public int LargeImageIndex { get => _largeImageIndex; set { _largeImageIndex = value; Changed?.Invoke(this, EventArgs.Empty); } }
        public bool AllowGlyphSkinning { get; set; }
    }

    /// <summary>A command of a bar or ribbon. Its properties raise Changed so that the strips
    /// showing it follow, and it takes data bindings like a control.</summary>
    public class BarItem : Component, IBindableComponent, INotifyPropertyChanged
    {
        private string _caption;
        private bool _enabled = true;
        private BarItemVisibility _visibility;
        private SuperToolTip _superTip;
        private ControlBindingsCollection _bindings;
        private BindingContext _bindingContext;

        public BarItem()
        {
            ImageOptions.Changed += (s, e) => OnChanged(nameof(ImageOptions));
        }

        public string Caption { get => _caption; set { _caption = value; OnChanged(); } }
        public bool Enabled { get => _enabled; set { _enabled = value; OnChanged(); } }
        public BarItemVisibility Visibility { get => _visibility; set { _visibility = value; OnChanged(); } }
        public SuperToolTip SuperTip { get => _superTip; set { _superTip = value; OnChanged(); } }
        public BarItemImageOptions ImageOptions { get; } = new BarItemImageOptions();
        public int ImageIndex { get => ImageOptions.ImageIndex; set => ImageOptions.ImageIndex = value; }
        public int LargeImageIndex { get => ImageOptions.LargeImageIndex; set => ImageOptions.LargeImageIndex = value; }
        public Image Glyph { get => ImageOptions.Image; set => ImageOptions.Image = value; }
        public int Id { get; set; } = -1;
        public string Name { get; set; }
        public object Tag { get; set; }
        public string Hint { get; set; }
        public string Description { get; set; }
        public string KeyTip { get; set; }
        public string AccessibleName { get; set; }
        public string AccessibleDescription { get; set; }
        public Guid CategoryGuid { get; set; }
        public RibbonItemStyles RibbonStyle { get; set; }
        public BarItemPaintStyle PaintStyle { get; set; }
        public bool AllowRightClickInMenu { get; set; } = true;
        public bool CanDrag { get; set; } = true;
        public int SmallWithTextWidth { get; set; }
        public int SmallWithoutTextWidth { get; set; }
        public bool AllowDrawArrow { get; set; }
        public BarShortcut ItemShortcut { get; set; }
        public DefaultBoolean ShowItemShortcut { get; set; }

        /// <summary>The ribbon the item belongs to, once it is in its Items.</summary>
        public RibbonControl Ribbon { get; internal set; }

        /// <summary>The links that show this item.</summary>
        public IList<BarItemLink> Links => _links.AsReadOnly();
        internal readonly List<BarItemLink> _links = new List<BarItemLink>();

        public event ItemClickEventHandler ItemClick;
        public event PropertyChangedEventHandler PropertyChanged;
        internal event EventHandler Changed;

        public ControlBindingsCollection DataBindings => _bindings ?? (_bindings = new ControlBindingsCollection(this));

        public BindingContext BindingContext
        {
            get => _bindingContext ?? (_bindingContext = new BindingContext());
            set => _bindingContext = value;
        }

        internal virtual BarItemLink CreateLink() => new BarItemLink(this);

        /// <summary>Raises ItemClick as a click on the item would, for the first link.</summary>
        public void PerformClick() => PerformClick(_links.FirstOrDefault());

        internal void PerformClick(BarItemLink link)
        {
            if (!Enabled) return;
            OnClick(link);
        }

        internal virtual void OnClick(BarItemLink link)
        {
            var args = new ItemClickEventArgs(this, link);
            ItemClick?.Invoke(this, args);
            Ribbon?.RaiseItemClick(args);
        }

        protected void OnChanged([CallerMemberName] string property = null)
        {
            Changed?.Invoke(this, EventArgs.Empty);
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(property));
        }
    }

    public class BarShortcut
    {
        public BarShortcut(Keys key) { Key = key; }
        public Keys Key { get; }
    }

    /// <summary>A button with a pressed (Down) state.</summary>
    public class BarBaseButtonItem : BarItem
    {
        private bool _down;

        public int GroupIndex { get; set; }

        public bool Down
        {
            get => _down;
            set
            {
                if (_down == value) return;
                _down = value;
                OnChanged();
                OnDownChanged();
            }
        }

        protected virtual void OnDownChanged() { }
    }

    public class BarButtonItem : BarBaseButtonItem
    {
        public BarButtonStyle ButtonStyle { get; set; }
        public bool ActAsDropDown { get; set; }
        public PopupMenu DropDownControl { get; set; }
        public bool AllowAllUp { get; set; }

        internal override void OnClick(BarItemLink link)
        {
            if (ButtonStyle == BarButtonStyle.Check) Down = !Down;
            base.OnClick(link);
        }
    }

    /// <summary>A check button: Checked is its Down state.</summary>
    public class BarCheckItem : BarBaseButtonItem
    {
        public CheckBoxVisibility CheckBoxVisibility { get; set; }

        public bool Checked
        {
            get => Down;
            set => Down = value;
        }

        protected override void OnDownChanged()
        {
            OnChanged(nameof(Checked));
            CheckedChanged?.Invoke(this, new ItemClickEventArgs(this, Links.FirstOrDefault()));
        }

        public bool? BindableChecked { get => Checked; set => Checked = value ?? false; }

        public event ItemClickEventHandler CheckedChanged;

        internal override void OnClick(BarItemLink link)
        {
            Checked = !Checked;
            base.OnClick(link);
        }
    }

    public class BarStaticItem : BarItem
    {
        public StringAlignment TextAlignment { get; set; }
        public bool AutoSize { get; set; }
    }

    /// <summary>A sub-menu: the links it holds open below it.</summary>
    public class BarSubItem : BarItem
    {
        public BarSubItem()
        {
            ItemLinks = new BarItemLinkCollection();
        }

        public BarItemLinkCollection ItemLinks { get; }

        public LinksInfo LinksPersistInfo => new LinksInfo(ItemLinks);

        public BarItemLink AddItem(BarItem item) => ItemLinks.Add(item);

        public void AddItems(BarItem[] items)
        {
            foreach (var item in items) ItemLinks.Add(item);
        }

        public event EventHandler Popup;

        internal void RaisePopup() => Popup?.Invoke(this, EventArgs.Empty);

        internal override BarItemLink CreateLink() => new BarSubItemLink(this);
    }

    /// <summary>An item that shows an editor (its Edit settings) holding EditValue.</summary>
    public class BarEditItem : BarItem
    {
        private object _editValue;

        public RepositoryItem Edit { get; set; }
        public int EditWidth { get; set; } = 60;
        public DefaultBoolean AutoFillWidthInMenu { get; set; }
        public bool CausesValidation { get; set; }
        public int EditHeight { get; set; }

        public object EditValue
        {
            get => _editValue;
            set
            {
                if (Equals(_editValue, value)) return;
                _editValue = value;
                OnChanged();
                EditValueChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public event EventHandler EditValueChanged;
    }

    public class BarItemLink
    {
        private bool _beginGroup;
        private bool _visible = true;

        internal BarItemLink(BarItem item) { Item = item; }

        public BarItem Item { get; }
        public string Caption => Item?.Caption;
        public object Data { get; set; }
        internal BarItemLinkCollection Owner { get; set; }

        public bool BeginGroup { get => _beginGroup; set { _beginGroup = value; Owner?.OnChanged(); } }
        public bool Visible { get => _visible; set { _visible = value; Owner?.OnChanged(); } }

        /// <summary>The link's own image settings; unset ones fall back to the item's.</summary>
        public BarItemImageOptions ImageOptions { get; } = new BarItemImageOptions();

        public int ImageIndex
        {
            get => ImageOptions.ImageIndex >= 0 ? ImageOptions.ImageIndex : Item?.ImageIndex ?? -1;
            set => ImageOptions.ImageIndex = value;
        }

        public string KeyTip { get; set; }

        /// <summary>The strip item that shows this link, while it is shown.</summary>
        internal ToolStripItem StripItem { get; set; }

        /// <summary>The screen bounds of the link while it is shown.</summary>
        public Rectangle ScreenBounds
        {
            get
            {
                var strip = StripItem?.Owner;
                return strip == null ? Rectangle.Empty : strip.RectangleToScreen(StripItem.Bounds);
            }
        }
    }

    public class BarButtonItemLink : BarItemLink
    {
        internal BarButtonItemLink(BarItem item) : base(item) { }
    }

    public class BarSubItemLink : BarItemLink
    {
        internal BarSubItemLink(BarSubItem item) : base(item) { }
    }

    public class LinkPersistInfo
    {
        public LinkPersistInfo(BarItem item) : this(item, false) { }

        public LinkPersistInfo(BarItem item, bool beginGroup)
        {
            Item = item;
            BeginGroup = beginGroup;
        }

        public BarItem Item { get; }
        public bool BeginGroup { get; }
    }

    /// <summary>The designer's way to fill a link collection.</summary>
    public class LinksInfo
    {
        private readonly BarItemLinkCollection _links;

        internal LinksInfo(BarItemLinkCollection links) { _links = links; }

        public void AddRange(LinkPersistInfo[] infos)
        {
            foreach (var info in infos) _links.Add(info.Item).BeginGroup = info.BeginGroup;
        }
    }

    /// <summary>Links in order; each change raises Changed so that the owner redraws.</summary>
    public class BarItemLinkCollection : IEnumerable<BarItemLink>
    {
        private readonly List<BarItemLink> _links = new List<BarItemLink>();

        internal event EventHandler Changed;

        public int Count => _links.Count;

        public BarItemLink this[int index] => _links[index];

        public BarItemLink Add(BarItem item) => Insert(_links.Count, item);

        public BarItemLink Add(BarItem item, string keyTip)
        {
            var link = Add(item);
            link.KeyTip = keyTip;
            return link;
        }

        public BarItemLink Add(BarItem item, bool beginGroup)
        {
            var link = Add(item);
            link.BeginGroup = beginGroup;
            return link;
        }

        public void AddRange(BarItem[] items)
        {
            foreach (var item in items) Add(item);
        }

        public BarItemLink Insert(int index, BarItem item)
        {
            var link = item.CreateLink();
            link.Owner = this;
            item._links.Add(link);
            _links.Insert(Math.Min(Math.Max(index, 0), _links.Count), link);
            OnChanged();
            return link;
        }

        public void Remove(BarItemLink link)
        {
            if (!_links.Remove(link)) return;
            link.Item?._links.Remove(link);
            link.Owner = null;
            OnChanged();
        }

        public void Remove(BarItem item)
        {
            foreach (var link in _links.Where(l => l.Item == item).ToList()) Remove(link);
        }

        public void RemoveAt(int index) => Remove(_links[index]);

        public void Clear()
        {
            foreach (var link in _links)
            {
                link.Item?._links.Remove(link);
                link.Owner = null;
            }
            _links.Clear();
            OnChanged();
        }

        public int IndexOf(BarItemLink link) => _links.IndexOf(link);

        public bool Contains(BarItemLink link) => _links.Contains(link);

        internal void OnChanged() => Changed?.Invoke(this, EventArgs.Empty);

        public IEnumerator<BarItemLink> GetEnumerator() => _links.ToList().GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
}

// Stand-in for DevExpress.XtraEditors' tab control (DevExpress WinForms): XtraTabControl is a
// TabControl of XtraTabPages. Its header buttons (the custom ones, then Close) sit at the right
// end of the tab strip; a click on Close raises CloseButtonClick for the selected page.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraTab.Buttons;
using DevExpress.XtraTab.ViewInfo;

namespace DevExpress.XtraTab
{
    [Flags]
    public enum TabButtons { None = 0, Prev = 1, Next = 2, Close = 4, Default = 8 }

    public enum TabButtonShowMode { Default, Always, WhenNeeded, Never }

    public enum ClosePageButtonShowMode { Default, InActiveTabPageHeader, InAllTabPageHeaders, InTabControlHeader }

    public enum TabPageImagePosition { None, Near, Far, Center }

    public interface IXtraTabPage
    {
        string Text { get; }
    }

    public class XtraTabPage : TabPage, IXtraTabPage
    {
        public XtraTabPage() { }

        public XtraTabPage(string text) : base(text) { }

        public XtraTabControl TabControl => Parent as XtraTabControl;

        public SuperToolTip SuperTip { get; set; }

        public string Tooltip { get => ToolTipText; set => ToolTipText = value; }

        public bool PageVisible { get; set; } = true;

        public DefaultBoolean ShowCloseButton { get; set; }

        /// <summary>An image shown in the tab header instead of the ImageIndex image.</summary>
        public System.Drawing.Image Image { get; set; }

        /// <summary>Animates the header image (a loading indicator) until StopAnimation.</summary>
        public void StartAnimation() => System.Drawing.ImageAnimator.Animate(Image, (s, e) => Parent?.Invalidate());

        public void StopAnimation() => System.Drawing.ImageAnimator.StopAnimate(Image, null);
    }

    /// <summary>The tab control's pages, typed as XtraTabPages.</summary>
    public class XtraTabPageCollection : IEnumerable<XtraTabPage>
    {
        private readonly XtraTabControl _owner;

        internal XtraTabPageCollection(XtraTabControl owner) { _owner = owner; }

        private TabControl.TabPageCollection Pages => ((TabControl)_owner).TabPages;

        public int Count => Pages.Count;

        public XtraTabPage this[int index] => (XtraTabPage)Pages[index];

        public void Add(XtraTabPage page) => Pages.Add(page);

        public XtraTabPage Add(string text)
        {
            var page = new XtraTabPage(text);
            Pages.Add(page);
            return page;
        }

        public void AddRange(XtraTabPage[] pages) => Pages.AddRange(pages);

        public void Remove(XtraTabPage page) => Pages.Remove(page);

        public int IndexOf(XtraTabPage page) => Pages.IndexOf(page);

        public bool Contains(XtraTabPage page) => Pages.Contains(page);

        /// <summary>Moves a page to a new position.</summary>
        public void Move(int newIndex, XtraTabPage page)
        {
            var selected = _owner.SelectedTabPage;
            Pages.Remove(page);
            Pages.Insert(Math.Min(Math.Max(newIndex, 0), Pages.Count), page);
            if (selected != null) _owner.SelectedTabPage = selected;
        }

        public IEnumerator<XtraTabPage> GetEnumerator() => Pages.Cast<XtraTabPage>().GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class TabPageChangedEventArgs : EventArgs
    {
        public TabPageChangedEventArgs(XtraTabPage prevPage, XtraTabPage page)
        {
            PrevPage = prevPage;
            Page = page;
        }

        public XtraTabPage PrevPage { get; }
        public XtraTabPage Page { get; }
    }

    public delegate void TabPageChangedEventHandler(object sender, TabPageChangedEventArgs e);

    public class ClosePageButtonEventArgs : EventArgs
    {
        public ClosePageButtonEventArgs(XtraTabPage page) { Page = page; PrevPage = page; }

        public XtraTabPage Page { get; }
        public XtraTabPage PrevPage { get; }
    }

    public class XtraTabControl : TabControl, System.ComponentModel.ISupportInitialize
    {
        private const int ButtonWidth = 20;
        private XtraTabPage _lastSelected;
        private ImageCollection _images;

        public XtraTabControl()
        {
            TabPages = new XtraTabPageCollection(this);
            ViewInfo = new SkinTabControlViewInfo(this);
            CustomHeaderButtons = new CustomHeaderButtonCollection();
        }

        public new XtraTabPageCollection TabPages { get; }

        public CustomHeaderButtonCollection CustomHeaderButtons { get; }

        public BaseTabControlViewInfo ViewInfo { get; }

        public BorderStyles BorderStyle { get; set; }
        public BorderStyles BorderStylePage { get; set; }
        public ClosePageButtonShowMode ClosePageButtonShowMode { get; set; }
        public DefaultBoolean HeaderAutoFill { get; set; }
        public TabButtons HeaderButtons { get; set; } = TabButtons.Default;
        public TabButtonShowMode HeaderButtonsShowMode { get; set; }
        public TabPageImagePosition PageImagePosition { get; set; }
        public DefaultBoolean ShowHeaderFocus { get; set; }
        public DefaultBoolean ShowTabHeader { get; set; }

        public ImageCollection Images
        {
            get => _images;
            set { _images = value; SyncImages(); }
        }

        public int TabPageWidth
        {
            get => ItemSize.Width;
            set
            {
                SizeMode = TabSizeMode.Fixed;
                ItemSize = new Size(value, ItemSize.Height == 0 ? 22 : ItemSize.Height);
            }
        }

        public XtraTabPage SelectedTabPage
        {
            get => SelectedTab as XtraTabPage;
            set => SelectedTab = value;
        }

        public int SelectedTabPageIndex
        {
            get => SelectedIndex;
            set => SelectedIndex = value;
        }

        /// <summary>The client area of the pages, in the control's coordinates.</summary>
        public Rectangle PageClientBounds => DisplayRectangle;

        public event TabPageChangedEventHandler SelectedPageChanged;
        public event EventHandler CloseButtonClick;
        public event CustomHeaderButtonEventHandler CustomHeaderButtonClick;

        public void BeginInit() { }
        public void EndInit() { }

        private int HeaderHeight => TabPages.Count == 0 ? 0 : Math.Max(GetTabRect(0).Bottom, 20);

        /// <summary>The header buttons from right to left: Close (when shown), then the custom ones in reverse order.</summary>
        internal IEnumerable<KeyValuePair<object, Rectangle>> HeaderButtonBounds()
        {
            var right = ClientSize.Width - 2;
            var height = HeaderHeight - 2;
            if ((HeaderButtons & TabButtons.Close) != 0)
            {
                right -= ButtonWidth;
                yield return new KeyValuePair<object, Rectangle>(TabButtons.Close, new Rectangle(right, 1, ButtonWidth, height));
            }
            for (var i = CustomHeaderButtons.Count - 1; i >= 0; i--)
            {
                if (!CustomHeaderButtons[i].Visible) continue;
                right -= ButtonWidth;
                yield return new KeyValuePair<object, Rectangle>(CustomHeaderButtons[i], new Rectangle(right, 1, ButtonWidth, height));
            }
        }

        public XtraTabHitInfo CalcHitInfo(Point point)
        {
            var info = new XtraTabHitInfo { HitPoint = point };
            if (TabPages.Count == 0) return info;
            foreach (var button in HeaderButtonBounds())
            {
                if (button.Value.Contains(point))
                {
                    info.HitTest = XtraTabHitTest.PageHeaderButtons;
                    info.Button = button.Key;
                    return info;
                }
            }
            for (var i = 0; i < TabPages.Count; i++)
            {
                if (GetTabRect(i).Contains(point))
                {
                    info.HitTest = XtraTabHitTest.PageHeader;
                    info.Page = TabPages[i];
                    return info;
                }
            }
            if (DisplayRectangle.Contains(point))
            {
                info.HitTest = XtraTabHitTest.PageClient;
                info.Page = SelectedTabPage;
            }
            return info;
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            var page = SelectedTabPage;
            SelectedPageChanged?.Invoke(this, new TabPageChangedEventArgs(_lastSelected, page));
            _lastSelected = page;
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            SyncImages();
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (e.Button != MouseButtons.Left) return;
            var info = CalcHitInfo(e.Location);
            if (info.HitTest != XtraTabHitTest.PageHeaderButtons) return;
            if (info.Button is TabButtons && SelectedTabPage != null)
                CloseButtonClick?.Invoke(this, new ClosePageButtonEventArgs(SelectedTabPage));
            else if (info.Button is CustomHeaderButton custom && custom.Enabled)
                CustomHeaderButtonClick?.Invoke(this, new CustomHeaderButtonEventArgs(custom));
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            PaintHeaderButtons(e.Graphics);
        }

        private void PaintHeaderButtons(Graphics graphics)
        {
            foreach (var button in HeaderButtonBounds())
            {
                var enabled = !(button.Key is CustomHeaderButton c) || c.Enabled;
                var text = button.Key is CustomHeaderButton custom ? (custom.Caption == "Back" ? "<" : custom.Caption == "Forward" ? ">" : custom.Caption) : "x";
                if (button.Key is CustomHeaderButton withImage && withImage.Image != null)
                    graphics.DrawImage(withImage.Image, button.Value.X + 2, button.Value.Y + (button.Value.Height - 16) / 2, 16, 16);
                else
                    TextRenderer.DrawText(graphics, text, Font, button.Value, enabled ? ForeColor : SystemColors.GrayText, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
            }
        }

        /// <summary>Copies the ImageCollection into the ImageList that the tab headers draw from.</summary>
        private void SyncImages()
        {
            if (_images == null) return;
            if (ImageList == null) ImageList = new ImageList { ColorDepth = ColorDepth.Depth32Bit, ImageSize = _images.ImageSize };
            if (ImageList.Images.Count == _images.Images.Count) return;
            ImageList.Images.Clear();
            for (var i = 0; i < _images.Images.Count; i++)
                ImageList.Images.Add(_images.Images[i]);
        }
    }
}

namespace DevExpress.XtraTab.Buttons
{
    public class CustomHeaderButton : EditorButton
    {
        public CustomHeaderButton() { }

        public CustomHeaderButton(ButtonPredefines kind, string caption, int width, bool enabled, bool visible,
            EditorButtonImageOptions imageOptions, SerializableAppearanceObject appearance, string toolTip, object tag, SuperToolTip superTip)
            : base(kind)
        {
            Caption = caption;
            Enabled = enabled;
            Visible = visible;
            ImageOptions = imageOptions ?? new EditorButtonImageOptions();
            Appearance = appearance ?? new SerializableAppearanceObject();
            ToolTip = toolTip;
            Tag = tag;
            SuperTip = superTip;
        }

        public int Index { get; internal set; } = -1;
    }

    public class CustomHeaderButtonCollection : IEnumerable<CustomHeaderButton>
    {
        private readonly List<CustomHeaderButton> _buttons = new List<CustomHeaderButton>();

        public int Count => _buttons.Count;

        public CustomHeaderButton this[int index] => _buttons[index];

        public void Add(CustomHeaderButton button)
        {
            button.Index = _buttons.Count;
            _buttons.Add(button);
        }

        public void AddRange(CustomHeaderButton[] buttons)
        {
            foreach (var button in buttons) Add(button);
        }

        public IEnumerator<CustomHeaderButton> GetEnumerator() => _buttons.GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class CustomHeaderButtonEventArgs : EventArgs
    {
        public CustomHeaderButtonEventArgs(CustomHeaderButton button) { Button = button; }

        public CustomHeaderButton Button { get; }
    }

    public delegate void CustomHeaderButtonEventHandler(object sender, CustomHeaderButtonEventArgs e);

    public class XtraTabButton
    {
    }
}

namespace DevExpress.XtraTab.ViewInfo
{
    public enum XtraTabHitTest { None, PageHeader, PageHeaderButtons, PageClient }

    public class XtraTabHitInfo
    {
        public XtraTabHitTest HitTest { get; internal set; }
        public XtraTabPage Page { get; internal set; }
        public Point HitPoint { get; internal set; }
        internal object Button { get; set; }
    }

    public class BaseTabControlViewInfo
    {
        internal BaseTabControlViewInfo(XtraTabControl owner) { HeaderInfo = new BaseTabHeaderViewInfo(owner); }

        public BaseTabHeaderViewInfo HeaderInfo { get; }
    }

    public class SkinTabControlViewInfo : BaseTabControlViewInfo
    {
        internal SkinTabControlViewInfo(XtraTabControl owner) : base(owner) { }
    }

    public class BaseTabHeaderViewInfo
    {
        internal BaseTabHeaderViewInfo(XtraTabControl owner) { Buttons = new TabButtonsPanel(owner); }

        public TabButtonsPanel Buttons { get; }
    }

    /// <summary>Where the tab strip's header buttons are drawn.</summary>
    public class TabButtonsPanel
    {
        private readonly XtraTabControl _owner;

        internal TabButtonsPanel(XtraTabControl owner) { _owner = owner; }

        public Rectangle GetButtonBounds(EditorButton button) =>
            _owner.HeaderButtonBounds().Where(b => ReferenceEquals(b.Key, button)).Select(b => b.Value).FirstOrDefault();
    }
}

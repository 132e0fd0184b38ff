// Stand-in for DevExpress.XtraEditors (DevExpress WinForms): the editors as plain Windows Forms
// controls (SimpleButton a Button, TextEdit a TextBox, CheckEdit a CheckBox, LabelControl a Label,
// ListBoxControl a ListBox, PanelControl a Panel, SplitContainerControl a SplitContainer).
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.Utils.Menu;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    public class SimpleButtonImageOptions
    {
        private readonly ButtonBase _button;

        internal SimpleButtonImageOptions(ButtonBase button) { _button = button; }

        public Image Image { get => _button.Image; set => _button.Image = value; }
        public bool AllowGlyphSkinning { get; set; }
    }

    public class SimpleButton : Button
    {
        public SimpleButton()
        {
            Appearance = new AppearanceObject(this);
            ImageOptions = new SimpleButtonImageOptions(this);
        }

        public new AppearanceObject Appearance { get; }
        public SimpleButtonImageOptions ImageOptions { get; }
    }

    public class LabelControl : Label
    {
        public LabelControl()
        {
            Appearance = new AppearanceObject(this);
            AutoSize = true;
        }

        public AppearanceObject Appearance { get; }

        public LabelAutoSizeMode AutoSizeMode
        {
            get => AutoSize ? LabelAutoSizeMode.Default : LabelAutoSizeMode.None;
            set => AutoSize = value != LabelAutoSizeMode.None;
        }

        public bool AllowHtmlString { get; set; }
        public bool LineVisible { get; set; }
    }

    public enum LabelAutoSizeMode { Default, None, Horizontal, Vertical }

    /// <summary>A label whose text is a link; clicking it raises HyperlinkClick.</summary>
    public class HyperlinkLabelControl : LinkLabel
    {
        public HyperlinkLabelControl()
        {
            Appearance = new AppearanceObject(this);
            AutoSize = true;
            LinkClicked += (s, e) => HyperlinkClick?.Invoke(this, new HyperlinkClickEventArgs { Text = Text, Link = e.Link.LinkData as string ?? Text });
        }

        public AppearanceObject Appearance { get; }
        public bool LineVisible { get; set; }

        public event HyperlinkClickEventHandler HyperlinkClick;
    }

    public class CheckEdit : CheckBox
    {
        public CheckEdit()
        {
            Properties.Appearance = new AppearanceObject(this);
            Properties.CaptionChanged += (s, e) => Text = Properties.Caption;
        }

        public RepositoryItemCheckEdit Properties { get; } = new RepositoryItemCheckEdit();

        public object EditValue { get => Checked; set => Checked = value is bool b && b; }
    }

    /// <summary>A TextBox that raises EditValueChanged with its text and has an editor's settings.</summary>
    public class TextEdit : TextBox
    {
        public TextEdit()
        {
            TextChanged += (s, e) => OnEditValueChanged(e);
        }

        public RepositoryItemTextEdit Properties => PropertiesCore;

        protected virtual RepositoryItemTextEdit PropertiesCore { get; } = new RepositoryItemTextEdit();

        public object EditValue { get => Text; set => Text = value?.ToString() ?? string.Empty; }

        public IDXMenuManager MenuManager { get; set; }

        public bool EditorContainsFocus => Focused;

        public event EventHandler EditValueChanged;

        protected virtual void OnEditValueChanged(EventArgs e) => EditValueChanged?.Invoke(this, e);
    }

    public class ButtonEdit : TextEdit
    {
        private readonly RepositoryItemButtonEdit _properties = new RepositoryItemButtonEdit();

        public new RepositoryItemButtonEdit Properties => (RepositoryItemButtonEdit)PropertiesCore;

        protected override RepositoryItemTextEdit PropertiesCore => _properties;
    }

    /// <summary>The search box: a TextEdit whose EditValueChanged is held back while the user types
    /// when the settings ask for buffered firing.</summary>
    public class SearchControl : TextEdit
    {
        private readonly RepositoryItemSearchControl _properties = new RepositoryItemSearchControl();
        private readonly Timer _delay = new Timer();

        public SearchControl()
        {
            _delay.Tick += (s, e) => { _delay.Stop(); base.OnEditValueChanged(EventArgs.Empty); };
        }

        public new RepositoryItemSearchControl Properties => _properties;

        protected override RepositoryItemTextEdit PropertiesCore => _properties;

        public Control Client { get; set; }

        protected override void OnEditValueChanged(EventArgs e)
        {
            if (_properties.EditValueChangedFiringMode != EditValueChangedFiringMode.Buffered || _properties.EditValueChangedDelay <= 0)
            {
                base.OnEditValueChanged(e);
                return;
            }
            _delay.Stop();
            _delay.Interval = _properties.EditValueChangedDelay;
            _delay.Start();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) _delay.Dispose();
            base.Dispose(disposing);
        }
    }

    /// <summary>A ListBox; with AllowHtmlDraw on, an item holding &lt;b&gt; tags is drawn bold without them.</summary>
    public class ListBoxControl : ListBox, System.ComponentModel.ISupportInitialize
    {
        public void BeginInit() { }

        public void EndInit() { }

        private DefaultBoolean _allowHtmlDraw;

        public ListBoxControl()
        {
            Appearance = new AppearanceObject(this);
        }

        public AppearanceObject Appearance { get; }
        public bool ShowFocusRect { get; set; } = true;
        public bool ItemAutoHeight { get; set; }

        public DefaultBoolean AllowHtmlDraw
        {
            get => _allowHtmlDraw;
            set
            {
                _allowHtmlDraw = value;
                if (value == DefaultBoolean.True && DrawMode == DrawMode.Normal) DrawMode = DrawMode.OwnerDrawFixed;
            }
        }

        public void UnSelectAll() => ClearSelected();

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            e.DrawBackground();
            if (e.Index < 0 || e.Index >= Items.Count) return;
            var text = Items[e.Index]?.ToString() ?? string.Empty;
            var font = e.Font;
            if (_allowHtmlDraw == DefaultBoolean.True && text.Contains("<b>"))
            {
                text = text.Replace("<b>", string.Empty).Replace("</b>", string.Empty);
                font = new Font(e.Font, FontStyle.Bold);
            }
            TextRenderer.DrawText(e.Graphics, text, font, e.Bounds, e.ForeColor, TextFormatFlags.Left | TextFormatFlags.VerticalCenter);
            if (ShowFocusRect) e.DrawFocusRectangle();
        }
    }

    public class ImageListBoxItem
    {
        public ImageListBoxItem() { }

        public ImageListBoxItem(object value, int imageIndex) { Value = value; ImageIndex = imageIndex; }

        public ImageListBoxItem(object value, string description, int imageIndex) : this(value, imageIndex) { Description = description; }

        public object Value { get; set; }
        public string Description { get; set; }
        public int ImageIndex { get; set; } = -1;
        public object Tag { get; set; }

        public override string ToString() => Description ?? Value?.ToString() ?? string.Empty;
    }

    /// <summary>The items of an ImageListBoxControl.</summary>
    public class ImageListBoxItemCollection : IEnumerable
    {
        private readonly ListBox.ObjectCollection _items;

        internal ImageListBoxItemCollection(ListBox.ObjectCollection items) { _items = items; }

        public int Count => _items.Count;
        public ImageListBoxItem this[int index] => (ImageListBoxItem)_items[index];

        public int Add(ImageListBoxItem item) => _items.Add(item);
        public int Add(object value, int imageIndex) => _items.Add(new ImageListBoxItem(value, imageIndex));
        public int Add(object value) => _items.Add(value as ImageListBoxItem ?? new ImageListBoxItem(value, -1));
        public void Clear() => _items.Clear();
        public IEnumerator GetEnumerator() => _items.GetEnumerator();
    }

    /// <summary>A ListBox of ImageListBoxItems that draws each item's image from ImageList.</summary>
    public class ImageListBoxControl : ListBoxControl
    {
        public ImageListBoxControl()
        {
            DrawMode = DrawMode.OwnerDrawFixed;
            ItemHeight = 20;
            Items = new ImageListBoxItemCollection(base.Items);
        }

        public new ImageListBoxItemCollection Items { get; }

        public object ImageList { get; set; }

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            e.DrawBackground();
            if (e.Index < 0 || e.Index >= Items.Count) return;
            var item = base.Items[e.Index];
            var x = e.Bounds.X + 2;
            if (item is ImageListBoxItem imageItem && ImageList is ImageCollection images && imageItem.ImageIndex >= 0 && imageItem.ImageIndex < images.Images.Count)
            {
                var image = images.Images[imageItem.ImageIndex];
                e.Graphics.DrawImage(image, new Rectangle(x, e.Bounds.Y + (e.Bounds.Height - 16) / 2, 16, 16));
                x += 20;
            }
            TextRenderer.DrawText(e.Graphics, item?.ToString(), e.Font, new Point(x, e.Bounds.Y + 2), e.ForeColor);
            e.DrawFocusRectangle();
        }
    }

    public class PanelControl : Panel, ISupportInitialize
    {
        public PanelControl()
        {
            Appearance = new AppearanceObject(this);
        }

        public AppearanceObject Appearance { get; }

        public new BorderStyles BorderStyle
        {
            get => base.BorderStyle == System.Windows.Forms.BorderStyle.None ? BorderStyles.NoBorder : BorderStyles.Default;
            set => base.BorderStyle = value == BorderStyles.NoBorder ? System.Windows.Forms.BorderStyle.None : System.Windows.Forms.BorderStyle.FixedSingle;
        }

        public void BeginInit() { }
        public void EndInit() { }
    }

    public class SplitGroupPanel : PanelControl
    {
    }

    public enum SplitPanelVisibility { Both, Panel1, Panel2 }

    public enum SplitFixedPanel { None, Panel1, Panel2 }

    /// <summary>A SplitContainer whose two panels are PanelControls filling its own panels.</summary>
    public class SplitContainerControl : SplitContainer, ISupportInitialize
    {
        public SplitContainerControl()
        {
            Panel1 = new SplitGroupPanel { Dock = DockStyle.Fill };
            Panel2 = new SplitGroupPanel { Dock = DockStyle.Fill };
            base.Panel1.Controls.Add(Panel1);
            base.Panel2.Controls.Add(Panel2);
        }

        public new SplitGroupPanel Panel1 { get; }
        public new SplitGroupPanel Panel2 { get; }

        public ToolTipController ToolTipController { get; set; }

        public bool Horizontal
        {
            get => Orientation == System.Windows.Forms.Orientation.Vertical;
            set => Orientation = value ? System.Windows.Forms.Orientation.Vertical : System.Windows.Forms.Orientation.Horizontal;
        }

        private int _splitterPosition;

        /// <summary>The splitter's distance from the left; a value the present width can't take yet is applied once it can.</summary>
        public int SplitterPosition
        {
            get => SplitterDistance;
            set
            {
                _splitterPosition = value;
                if (value > 0 && value < Width - Panel2MinSize - SplitterWidth) SplitterDistance = value;
            }
        }

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            if (_splitterPosition > 0 && SplitterDistance != _splitterPosition && _splitterPosition < Width - Panel2MinSize - SplitterWidth)
                SplitterDistance = _splitterPosition;
        }

        public SplitPanelVisibility PanelVisibility
        {
            get => Panel1Collapsed ? SplitPanelVisibility.Panel2 : Panel2Collapsed ? SplitPanelVisibility.Panel1 : SplitPanelVisibility.Both;
            set
            {
                Panel1Collapsed = value == SplitPanelVisibility.Panel2;
                Panel2Collapsed = value == SplitPanelVisibility.Panel1;
            }
        }

        public new SplitFixedPanel FixedPanel
        {
            get => (SplitFixedPanel)(int)base.FixedPanel;
            set => base.FixedPanel = (System.Windows.Forms.FixedPanel)(int)value;
        }

        public bool Collapsed
        {
            get => Panel1Collapsed;
            set => Panel1Collapsed = value;
        }

        public void BeginInit() { }
        public void EndInit() { }
    }

    public static class XtraMessageBox
    {
        public static DialogResult Show(string text) => MessageBox.Show(text);
        public static DialogResult Show(string text, string caption) => MessageBox.Show(text, caption);
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons) => MessageBox.Show(text, caption, buttons);
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon) => MessageBox.Show(text, caption, buttons, icon);
        public static DialogResult Show(IWin32Window owner, string text) => MessageBox.Show(owner, text);
        public static DialogResult Show(IWin32Window owner, string text, string caption) => MessageBox.Show(owner, text, caption);
        public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons) => MessageBox.Show(owner, text, caption, buttons);
        public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon) => MessageBox.Show(owner, text, caption, buttons, icon);
    }
}

namespace DevExpress.XtraEditors.Controls
{
    public enum StringId { XtraTabClientCloseForm }

    /// <summary>The editors' strings; a subclass may replace some and is set as Active.</summary>
    public class Localizer
    {
        private static Localizer _active = new Localizer();

        public static Localizer Active
        {
            get => _active;
            set => _active = value ?? new Localizer();
        }

        public virtual string GetLocalizedString(StringId id)
        {
            switch (id)
            {
                case StringId.XtraTabClientCloseForm: return "Close";
                default: return id.ToString();
            }
        }
    }
}

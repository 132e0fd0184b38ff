// Stands in for the backstage controls of Codejock's CommandBars ActiveX (XtremeCommandBars.dll): the
// backstage button (a button raising Click and its mouse and key events), the separator (a line with an
// optional text) and the list box of gallery items (raising ItemClick), with the types their wrappers name.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Windows.Forms;

namespace XtremeCommandBars
{
    [Guid("0c3e0b76-7f1a-4c55-8d0b-2f6a1e9b4c12")]
    public interface _DBackstageButtonEvents
    {
        void Click();
        void MouseDown(short button, short shift, int x, int y);
        void MouseMove(short button, short shift, int x, int y);
        void MouseUp(short button, short shift, int x, int y);
        void KeyDown(ref short keyCode, short shift);
        void KeyPress(ref short keyAscii);
        void KeyUp(ref short keyCode, short shift);
    }

    [Guid("5a4e2d9c-3b61-47f0-a8c2-91d7e6f0b823")]
    public interface _DBackstageListBoxEvents
    {
        void ItemClick(CommandBarGalleryItem item);
        void MouseDown(short button, short shift, int x, int y);
        void MouseUp(short button, short shift, int x, int y);
    }

    /// <summary>The separator raises no events.</summary>
    [Guid("e2f7c4a1-96b3-4d0e-b5a8-3c1f0d72e964")]
    public interface _DBackstageSeparatorEvents { }

    public interface _DBackstageSeparator
    {
        bool Vertical { get; set; }
        string MarkupText { get; set; }
        void AboutBox();
    }

    public interface _DBackstageListBox
    {
        XTPVisualTheme VisualTheme { get; set; }
        bool ShowScrollBarAlways { get; set; }
        CommandBarGalleryItems Items { get; }
        CommandBarGallery Gallery { get; }
        ImageManagerIcons Icons { get; }
        ToolTipContext ToolTipContext { get; }
        PaintManager PaintManager { get; }
        void CreateRecentFileListItems(RecentFileList recentFileList);
        CommandBarGalleryItem HitTest(int x, int y);
        void AboutBox();
    }

    /// <summary>Data of an OLE drag; the stand-ins start no drags.</summary>
    public class DataObject { }

    public class ToolTipContext
    {
        public bool Enabled { get; set; } = true;
    }

    /// <summary>File names of recently used files, newest first.</summary>
    public class RecentFileList : List<string> { }

    public class CommandBarGalleryItem
    {
        public int Id { get; set; }
        public string Caption { get; set; }
        public override string ToString() => Caption;
    }

    public class CommandBarGalleryItems
    {
        private readonly ListBox.ObjectCollection items;

        internal CommandBarGalleryItems(ListBox.ObjectCollection items) { this.items = items; }

        public CommandBarGalleryItem AddItem(int id, string caption)
        {
            var item = new CommandBarGalleryItem { Id = id, Caption = caption };
            items.Add(item);
            return item;
        }

        public int Count => items.Count;

        public void DeleteAll() => items.Clear();
    }

    /// <summary>The gallery a backstage list box shows, with its items.</summary>
    public class CommandBarGallery
    {
        internal CommandBarGallery(CommandBarGalleryItems items) { Items = items; }

        public CommandBarGalleryItems Items { get; }
    }

    [Guid("33ea0ccd-09ed-4960-be8b-0a130005d259")]
    public class BackstageButton : Button, IConnectionPointContainer
    {
        private readonly EventSinks<_DBackstageButtonEvents> sinks;

        public BackstageButton()
        {
            sinks = new EventSinks<_DBackstageButtonEvents>(this);
            FlatStyle = FlatStyle.Flat;
            BackColor = Color.White;
        }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            sinks.Raise(s => s.Click());
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            sinks.Raise(s => s.MouseDown(MouseButton(e), Shift(), e.X, e.Y));
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            sinks.Raise(s => s.MouseMove(MouseButton(e), Shift(), e.X, e.Y));
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            sinks.Raise(s => s.MouseUp(MouseButton(e), Shift(), e.X, e.Y));
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            short keyCode = (short)e.KeyCode;
            sinks.Raise(s => s.KeyDown(ref keyCode, Shift()));
            e.Handled = keyCode == 0;
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            short keyAscii = (short)e.KeyChar;
            sinks.Raise(s => s.KeyPress(ref keyAscii));
            e.KeyChar = (char)keyAscii;
            e.Handled = keyAscii == 0;
        }

        protected override void OnKeyUp(KeyEventArgs e)
        {
            base.OnKeyUp(e);
            short keyCode = (short)e.KeyCode;
            sinks.Raise(s => s.KeyUp(ref keyCode, Shift()));
        }

        /// <summary>Button and shift state as an ActiveX event gives them: 1 left, 2 right, 4 middle; 1 Shift, 2 Ctrl, 4 Alt.</summary>
        internal static short MouseButton(MouseEventArgs e) =>
            (short)((e.Button & MouseButtons.Left) != 0 ? 1 : (e.Button & MouseButtons.Right) != 0 ? 2 : (e.Button & MouseButtons.Middle) != 0 ? 4 : 0);

        internal static short Shift() =>
            (short)(((ModifierKeys & Keys.Shift) != 0 ? 1 : 0) | ((ModifierKeys & Keys.Control) != 0 ? 2 : 0) | ((ModifierKeys & Keys.Alt) != 0 ? 4 : 0));

        void IConnectionPointContainer.FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP) => ppCP = sinks.Find(riid);

        void IConnectionPointContainer.EnumConnectionPoints(out IEnumConnectionPoints ppEnum) => throw new NotSupportedException();
    }

    [Guid("eac50828-7686-4638-be5d-85f1c01a191f")]
    public class BackstageSeparator : Control, _DBackstageSeparator
    {
        private bool vertical;

        public BackstageSeparator()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.SupportsTransparentBackColor, true);
            BackColor = Color.Transparent;
        }

        public bool Vertical { get => vertical; set { vertical = value; Invalidate(); } }

        /// <summary>Text shown before the line.</summary>
        public string MarkupText { get => Text; set { Text = value; Invalidate(); } }

        public void AboutBox() => MessageBox.Show("Backstage separator", "About");

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (vertical)
            {
                e.Graphics.DrawLine(SystemPens.ControlDark, Width / 2, 0, Width / 2, Height);
                return;
            }
            float textWidth = 0;
            if (!string.IsNullOrEmpty(Text))
            {
                e.Graphics.DrawString(Text, Font, SystemBrushes.ControlText, 0, 0);
                textWidth = e.Graphics.MeasureString(Text, Font).Width + 4;
            }
            e.Graphics.DrawLine(SystemPens.ControlDark, textWidth, Height / 2, Width, Height / 2);
        }
    }

    [Guid("2e3a86a4-aaaa-4fe4-8113-affedabe2712")]
    public class BackstageListBox : ListBox, _DBackstageListBox, IConnectionPointContainer
    {
        private readonly EventSinks<_DBackstageListBoxEvents> sinks;

        public BackstageListBox()
        {
            sinks = new EventSinks<_DBackstageListBoxEvents>(this);
            Items = new CommandBarGalleryItems(base.Items);
            Gallery = new CommandBarGallery(Items);
            PaintManager = new PaintManager(this);
            IntegralHeight = false;
        }

        public XTPVisualTheme VisualTheme { get; set; }

        public bool ShowScrollBarAlways { get => ScrollAlwaysVisible; set => ScrollAlwaysVisible = value; }

        public new CommandBarGalleryItems Items { get; }

        public CommandBarGallery Gallery { get; }

        public ImageManagerIcons Icons { get; } = new ImageManagerIcons();

        public ToolTipContext ToolTipContext { get; } = new ToolTipContext();

        public PaintManager PaintManager { get; }

        /// <summary>Lists the files of the recent file list, numbered from 1.</summary>
        public void CreateRecentFileListItems(RecentFileList recentFileList)
        {
            for (int i = 0; i < recentFileList.Count; i++) Items.AddItem(i + 1, recentFileList[i]);
        }

        /// <summary>The item at the point, or Nothing.</summary>
        public CommandBarGalleryItem HitTest(int x, int y)
        {
            int index = IndexFromPoint(x, y);
            return index == NoMatches ? null : (CommandBarGalleryItem)base.Items[index];
        }

        public void AboutBox() => MessageBox.Show("Backstage list box", "About");

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            sinks.Raise(s => s.MouseDown(BackstageButton.MouseButton(e), BackstageButton.Shift(), e.X, e.Y));
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            sinks.Raise(s => s.MouseUp(BackstageButton.MouseButton(e), BackstageButton.Shift(), e.X, e.Y));
            CommandBarGalleryItem item = HitTest(e.X, e.Y);
            if (item != null) sinks.Raise(s => s.ItemClick(item));
        }

        void IConnectionPointContainer.FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP) => ppCP = sinks.Find(riid);

        void IConnectionPointContainer.EnumConnectionPoints(out IEnumConnectionPoints ppEnum) => throw new NotSupportedException();
    }
}

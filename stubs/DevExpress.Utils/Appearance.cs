// Stand-in for DevExpress.Utils (DevExpress WinForms): appearance settings. An appearance that
// belongs to a control hands its font and colours on to that control.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.Utils
{
    public class AppearanceOptions
    {
        public bool UseFont { get; set; }
        public bool UseForeColor { get; set; }
        public bool UseBackColor { get; set; }
        public bool UseBorderColor { get; set; }
        public bool UseTextOptions { get; set; }
        public bool UseImage { get; set; }
    }

    public class TextOptions
    {
        public HorzAlignment HAlignment { get; set; }
    }

    public class AppearanceObject
    {
        private readonly Control _owner;
        private Font _font;
        private Color _foreColor, _backColor;

        /// <summary>The font of appearances that set none of their own.</summary>
        public static Font DefaultFont { get; set; } = Control.DefaultFont;

        public AppearanceObject() { }
        public AppearanceObject(Control owner) { _owner = owner; }

        public AppearanceOptions Options { get; } = new AppearanceOptions();
        public TextOptions TextOptions { get; } = new TextOptions();

        public Font Font
        {
            get => _font ?? _owner?.Font ?? DefaultFont;
            set { _font = value; Options.UseFont = true; if (_owner != null && value != null) _owner.Font = value; }
        }

        public Color ForeColor
        {
            get => _foreColor;
            set { _foreColor = value; if (_owner != null) _owner.ForeColor = value; }
        }

        public Color BackColor
        {
            get => _backColor;
            set { _backColor = value; if (_owner != null) TrySetBackColor(value); }
        }

        public Color BackColor2 { get; set; }
        public Color BorderColor { get; set; }

        private void TrySetBackColor(Color value)
        {
            try { _owner.BackColor = value; } catch (ArgumentException) { }
        }
    }

    public class SerializableAppearanceObject : AppearanceObject
    {
    }
}

/*
 * A color palette panel that sets its two headings from LangResource when loaded. A click on a
 * color swatch becomes a ColorClicked event that carries the swatch's brush as a string. A click
 * on its close button is passed on as CloseClicked.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media;
using System.Windows.Shapes;

namespace Evdavia.NET.WpfUi.Publishing
{
    public partial class ColorPicker : UserControl
    {
        public event EventHandler ColorClicked;
        public event EventHandler CloseClicked;
        public ColorPicker()
        {
            this.InitializeComponent();
            this.Loaded += new RoutedEventHandler(ColorPicker_Loaded);
        }

        void ColorPicker_Loaded(object sender, RoutedEventArgs e)
        {
            this.txtBlock_StdColors.Text = LangResource.GetResValue("PUBLISHUI_EMAILMSG_COLORPICKER_TEXTBLOCK_STANDARD_COLOR", "Standard Colors");
            this.txtBlock_MoreColors.Text = LangResource.GetResValue("PUBLISHUI_EMAILMSG_COLORPICKER_TEXTBLOCK_MORE_COLOR", "More Colors");
        }

        /// <summary>
        /// Expects sender to be a Rectangle with a Fill, as colorControl passes its rectangle; for
        /// a SolidColorBrush the string is its color in #AARRGGBB form, and that string, not this
        /// control, becomes the event's sender.
        /// </summary>
        private void colorControl_ControlClick(object sender, EventArgs e)
        {
            string bgColor = (sender as Rectangle).Fill.ToString();
            if (ColorClicked != null)
                ColorClicked(bgColor, new EventArgs());
        }

        private void closeAdorner1_RemoveLinkClicked(object sender, EventArgs e)
        {
            if (this.CloseClicked != null)
                this.CloseClicked(this, new EventArgs());
        }
    }
}

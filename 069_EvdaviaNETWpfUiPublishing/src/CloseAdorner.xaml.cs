/*
 * A small close button that reports a press through RemoveLinkClicked and recolors its rectangle
 * and two lines as feedback. Pressing darkens them to dark gray and releasing restores white. The
 * event fires on the press itself, not on the release.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;

namespace Evdavia.NET.WpfUi.Publishing
{
    /// <summary>
    /// Interaction logic for CloseAdorner.xaml
    /// </summary>
    public partial class CloseAdorner : UserControl
    {
        /// <summary>
        /// Raised with this control as sender when the left button is pressed over it.
        /// </summary>
        public event EventHandler RemoveLinkClicked;

        public CloseAdorner()
        {
            this.InitializeComponent();

            this.MouseDown += new MouseButtonEventHandler(CloseAdorner_MouseDown);
            this.MouseUp += new MouseButtonEventHandler(CloseAdorner_MouseUp);
        }

        void CloseAdorner_MouseUp(object sender, MouseButtonEventArgs e)
        {
            this.rectangle.Stroke = Brushes.White;
            this.rectangle.StrokeThickness = 1.5;
            this.line.Stroke = Brushes.White;
            this.line1.Stroke = Brushes.White;
        }

        void CloseAdorner_MouseDown(object sender, MouseButtonEventArgs e)
        {
            // Checks the live left-button state, so a press of another button alone changes
            // nothing and raises no event.
            if (Mouse.LeftButton == MouseButtonState.Pressed)
            {
                this.rectangle.Stroke = Brushes.DarkGray;
                this.rectangle.StrokeThickness = 1;
                this.line.Stroke = Brushes.DarkGray;
                this.line1.Stroke = Brushes.DarkGray;

                if (this.RemoveLinkClicked != null)
                    this.RemoveLinkClicked(this, new EventArgs());
            }
        }
    }
}

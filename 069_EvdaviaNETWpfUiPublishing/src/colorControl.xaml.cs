/*
 * A clickable color swatch that raises ControlClick on a press of any mouse button over its
 * rectangle, passing the rectangle itself as sender so handlers can read its Fill.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media.Animation;

namespace Evdavia.NET.WpfUi.Publishing
{
    public partial class colorControl : UserControl
    {
        public event EventHandler ControlClick;
        public colorControl()
        {
            InitializeComponent();
        }

        private void rectangle_MouseDown(object sender, MouseButtonEventArgs e)
        {
            if( this.ControlClick != null )
                this.ControlClick( this.rectangle, new EventArgs() );
        }
    }
}

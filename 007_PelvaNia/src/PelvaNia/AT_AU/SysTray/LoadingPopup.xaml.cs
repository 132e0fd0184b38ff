using System.Windows;
using System.Windows.Controls;

namespace PelvaNia.AT_AU.SysTray
{
    /// <summary>
    /// Balloon shown while the console starts.
    /// </summary>
    public partial class LoadingPopup : UserControl
    {
        public static readonly DependencyProperty BalloonTitleProperty =
            DependencyProperty.Register("BalloonTitle", typeof(string), typeof(LoadingPopup));

        public LoadingPopup()
        {
            InitializeComponent();
        }

        public string BalloonTitle
        {
            get { return (string)GetValue(BalloonTitleProperty); }
            set { SetValue(BalloonTitleProperty, value); }
        }
    }
}

/*
 * Code-behind for the splash window; the constructor only loads its XAML layout.
 */
using System.Windows;

namespace PelvaNia.AT_AU.Console
{
    public partial class SplashScreen : Window
    {
        public SplashScreen()
        {
            InitializeComponent();
        }
    }
}

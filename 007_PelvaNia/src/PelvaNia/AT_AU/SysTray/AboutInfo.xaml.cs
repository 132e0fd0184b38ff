using System.Reflection;
using System.Windows;
using PelvaNia.AT_AU.Util.Resources;
using Localization = PelvaNia.AT_AU.Util.Resources.Localization;

namespace PelvaNia.AT_AU.SysTray
{
    /// <summary>
    /// The program's name and version.
    /// </summary>
    public partial class AboutInfo : Window
    {
        public AboutInfo()
        {
            InitializeComponent();
            AssemblyName name = Assembly.GetExecutingAssembly().GetName();
            ProductName.Text = name.Name;
            VersionText.Text = Localization.GetString("VersionInformation") + ": " + name.Version;
        }

        private void OK_Click(object sender, RoutedEventArgs e) => Close();
    }
}

using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using PelvaNia.AT_AU.Util.Resources;
using Localization = PelvaNia.AT_AU.Util.Resources.Localization;

namespace PelvaNia.AT_AU.SysTray
{
    /// <summary>
    /// Balloon telling that invoices (a count above 0) or updates are available; a click opens the
    /// console.
    /// </summary>
    public partial class UpdateAvailPopup : UserControl
    {
        public UpdateAvailPopup(int invoicecount)
        {
            InitializeComponent();
            if (invoicecount > 0)
            {
                BalloonTitle.Text = Localization.GetString("MsgInvoicesAvailable") + " (" + invoicecount + ")";
                BalloonText.Text = Localization.GetString("BalloonRenewPlanText");
            }
            else
            {
                BalloonTitle.Text = Localization.GetString("BalloonUpAvailTitle");
                BalloonText.Text = Localization.GetString("BalloonUpAvailText");
            }
        }

        private void Balloon_Click(object sender, MouseButtonEventArgs e)
        {
            MainWindow main = Application.Current.Windows.OfType<MainWindow>().FirstOrDefault();
            if (main != null)
                main.OpenSAU();
        }
    }
}

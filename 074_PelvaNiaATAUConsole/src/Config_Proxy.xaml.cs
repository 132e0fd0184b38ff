using System.Windows;
using System.Windows.Controls;
using DevExpress.Xpf.Core;
using PelvaNia.AT_AU.Util;
using PelvaNia.AT_AU.Util.Resources;

namespace PelvaNia.AT_AU.Console
{
    /// <summary>
    /// The proxy the update client goes through: none, the system's, or one by address, with the
    /// signed-in user's credentials or custom ones.
    /// </summary>
    public partial class Config_Proxy : UserControl
    {
        public Config_Proxy()
        {
            InitializeComponent();

            SAU_Environment env = new SAU_Environment(isAdmin: true);
            UseProxy.IsChecked = env.proxy.use;
            UseDefaultProxy.IsChecked = env.proxy.usedefault;
            ProxyAddress.Text = env.proxy.address;
            UseCustomCredentials.IsChecked = !env.proxy.usedefaultcredentials;
            Domain.Text = env.proxy.domain;
            UserName.Text = env.proxy.credentials.User;
            Password.Text = ConfirmPassword.Text = env.proxy.credentials.Password;
        }

        private static void MyMessageBox(string messageid, string fieldid = null)
        {
            string message = Localization.GetString(messageid);
            if (fieldid != null)
                message = string.Format(message, Localization.GetString(fieldid));
            DXMessageBox.Show(message, Localization.GetString("SageAdvisorUpdate"), MessageBoxButton.OK, MessageBoxImage.Information);
        }

        /// <summary>Checks stop at the first missing or mismatched field, which is named in the message.</summary>
        private bool ProxyFormValidated()
        {
            if (UseProxy.IsChecked != true)
                return true;
            if (UseDefaultProxy.IsChecked != true && string.IsNullOrWhiteSpace(ProxyAddress.Text))
            {
                MyMessageBox("MsgFieldIsRequired", "Error_ProxyServerAddress");
                return false;
            }
            if (UseCustomCredentials.IsChecked == true)
            {
                if (string.IsNullOrWhiteSpace(UserName.Text))
                {
                    MyMessageBox("MsgFieldIsRequired", "Error_UserName");
                    return false;
                }
                if (string.IsNullOrEmpty(Password.Text))
                {
                    MyMessageBox("MsgFieldIsRequired", "Error_Password");
                    return false;
                }
                if (Password.Text != ConfirmPassword.Text)
                {
                    MyMessageBox("MsgPasswordNoMatchConfirm");
                    return false;
                }
            }
            return true;
        }

        private void SaveProxy_Click(object sender, RoutedEventArgs e)
        {
            if (!ProxyFormValidated())
                return;
            SAU_Environment env = new SAU_Environment(isAdmin: true);
            env.proxy.use = UseProxy.IsChecked == true;
            env.proxy.usedefault = UseDefaultProxy.IsChecked == true;
            env.proxy.address = ProxyAddress.Text;
            env.proxy.usedefaultcredentials = UseCustomCredentials.IsChecked != true;
            env.proxy.domain = Domain.Text;
            env.proxy.credentials.User = UserName.Text;
            env.proxy.credentials.Password = Password.Text;
            MyMessageBox(env.StoreMe() ? "MsgSettingsSaved" : "MsgSettingsFailed");
        }
    }
}

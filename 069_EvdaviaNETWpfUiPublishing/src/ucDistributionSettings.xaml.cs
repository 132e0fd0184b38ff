/*
 * Edits the email delivery settings used for distribution. The constructor fills the controls from
 * a saved EmailSettings or sets defaults, and the radio-button handlers enable the chosen option's
 * panel and clear the others. Reading MailSetting validates the inputs and builds a new
 * EmailSettings from them. Office 365 is not a separate radio button but the SMTP option with its
 * checkbox ticked, which also locks the SSL and port inputs. Validation looks for Outlook through
 * COM registration and the registry; for SMTP it checks the address format and pings the mail
 * server.
 */
using System;
using System.Globalization;
using System.Net.NetworkInformation;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using Microsoft.Win32;
using Evdavia.NET.Publishing;

namespace Evdavia.NET.WpfUi.Publishing
{
    /// <summary>
    /// Interaction logic for ucDistributionSettings.xaml
    /// </summary>
    public partial class ucDistributionSettings : UserControl
    {
        #region CONSTRUCTORS
        /// <summary>
        /// If a configuration exists, it is copied into the controls and the defaults are skipped.
        /// Otherwise the Outlook profile is preselected, with port 25 and with SSL and Office 365
        /// off.
        /// </summary>
        public ucDistributionSettings(EmailSettings MailSettings)
        {
            InitializeComponent();

            if (MailSettings.ConfigurationExists)
            {
                populateControls(MailSettings);
                return;
            }

            chkUseSSl.IsChecked = false;
            chkUseOffice365.IsChecked = false;
            radMyOutlook.IsChecked = true;
            stackExchange.IsEnabled = true;
            StackSMTP.IsEnabled = false;
            txtPortNumber.Text = "25";
        }
        #endregion

        #region PROPERTIES
        /// <summary>
        /// Validates on every read, so each read can show an error dialog and, for SMTP, ping the
        /// server. On failure it returns null after the dialog, so callers must check for null. The
        /// fields of every option are copied, not only those of the selected one.
        /// </summary>
        public EmailSettings MailSetting
        {
            get
            {
                EmailSettings settings = new EmailSettings();
                string validationSummary = "";

                if (!validateDistSettingsInputs(out validationSummary))
                {
                    modCommon.AppInfoError(validationSummary, LangResource.GetResValue("PUBLISHUI_UCPUBLISHINGDIRECTIVE_VALIDATEPUBDIRINPUTS_DISTRIBUTION_SETTINGS_HEADR", "Distribution Settings"));
                    return null;
                }

                settings._MailServerOption = getSelectedMailServerOption();
                settings.ExchangeServer = txtExchangeServer.Text;
                settings.ExchUserName = txtExchangeUserName.Text;
                // TryParse leaves 0 on failure. For the Outlook and Exchange options the port is
                // not validated, so text such as "abc" is saved as port 0.
                int portNumber;
                int.TryParse(txtPortNumber.Text, out portNumber);
                settings.PortNumber = portNumber;
                settings.SMTPEmailAddr = txtEmailAdress.Text;
                // IsChecked is a nullable bool; comparing it with true treats null as false.
                settings.useSSL = chkUseSSl.IsChecked == true;
                settings.SMTPLogonUserName = txtSMTPUserName.Text;
                settings.SMTPOutgoingMailServer = txtOutgoingMailServer.Text;
                settings.SMTPPassword = txtPassword.Password;
                settings.SMTPYourName = txtYourName.Text;

                return settings;
            }
        }
        #endregion

        #region EVENT HANDLERS
        /// <summary>
        /// Each text is looked up by resource key, with the English text given as the second
        /// argument.
        /// </summary>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            labInstructions.Text = LangResource.GetResValue("PUBLISHUI_EMAILSETTINGS_INSTRUCTIONS", "Please select one of the following options for sending email and enter the required settings below:");
            radMyOutlook.Content = LangResource.GetResValue("PUBLISHUI_EMAILSETTINGS_USEOUTLOOKPROFILE", "Use My Outlook Profile");
            labMyOutlookDesc.Content = LangResource.GetResValue("PUBLISHUI_EMAILSETTINGS_USEOUTLOOKPROFILEDESC", "Email settings will be retrieved from the current outlook profile.");
            radExchangeServer.Content = LangResource.GetResValue("PUBLISHUI_EMAILSETTINGS_USEEXCHANGE", "Use Exchange Server");
            label2.Content = LangResource.GetResValue("PUBLISHUI_EMAILSETTINGS_EXCHANGESERVERNAME", "Microsoft Exchange Server:");
            label3.Content = LangResource.GetResValue("PUBLISHUI_EMAILSETTINGS_EXCHANGESERVERUSER", "User name:");
            radSMTPServer.Content = LangResource.GetResValue("PUBLISHUI_EMAILSETTINGS_USESMTP", "Use SMTP / Exchange Server");
            label9.Content = LangResource.GetResValue("PUBLISHUI_EMAILSETTINGS_SMTPUSERINFOHEADING", "User Information");
            label6.Content = LangResource.GetResValue("PUBLISHUI_EMAILSETTINGS_SMTPNAME", "Your name:");
            label7.Content = LangResource.GetResValue("PUBLISHUI_EMAILSETTINGS_SMTPEMAILADDRESS", "Email address:");
            label91.Content = LangResource.GetResValue("PUBLISHUI_EMAILSETTINGS_SMTPSERVERINFOHEADING", "Server Information");
            label22.Content = LangResource.GetResValue("PUBLISHUI_EMAILSETTINGS_SMTPMAILSERVERNAME", "Outgoing mail server:");
            lblssl.Content = LangResource.GetResValue("PUBLISHUI_EMAILSETTINGS_SMPTUSESSL", "Use SSL:");
            label912.Content = LangResource.GetResValue("PUBLISHUI_EMAILSETTINGS_SMTPLOGONINFOHEADING", "Logon Information");
            label61.Content = LangResource.GetResValue("PUBLISHUI_EMAILSETTINGS_SMTPLOGONUSER", "User name:");
            label71.Content = LangResource.GetResValue("PUBLISHUI_EMAILSETTINGS_SMTPLOGONPWD", "Password:");
            label24.Content = LangResource.GetResValue("PUBLISHUI_FILETRANSFER_PORTNUMBER", "Port number:");
        }

        /// <summary>
        /// Each of these three handlers unchecks the other two radio buttons and enables only the
        /// chosen option's panel. The Outlook description label is greyed out unless Outlook is
        /// chosen.
        /// </summary>
        private void radMyOutlook_Checked(object sender, RoutedEventArgs e)
        {
            labMyOutlookDesc.IsEnabled = true;
            radExchangeServer.IsChecked = false;
            stackExchange.IsEnabled = false;
            radSMTPServer.IsChecked = false;
            StackSMTP.IsEnabled = false;
        }

        private void radExchangeServer_Checked(object sender, RoutedEventArgs e)
        {
            radMyOutlook.IsChecked = false;
            labMyOutlookDesc.IsEnabled = false;
            stackExchange.IsEnabled = true;
            radSMTPServer.IsChecked = false;
            StackSMTP.IsEnabled = false;
        }

        private void radSMTPServer_Checked(object sender, RoutedEventArgs e)
        {
            radMyOutlook.IsChecked = false;
            labMyOutlookDesc.IsEnabled = false;
            StackSMTP.IsEnabled = true;
            radExchangeServer.IsChecked = false;
            stackExchange.IsEnabled = false;
        }

        /// <summary>
        /// Office 365 locks SSL and port editing, but MailSetting still reads their current values
        /// and validation still checks the port.
        /// </summary>
        private void chkUseOffice365_Checked(object sender, RoutedEventArgs e)
        {
            chkUseSSl.IsEnabled = false;
            txtPortNumber.IsEnabled = false;
        }

        private void chkUseOffice365_Unchecked(object sender, RoutedEventArgs e)
        {
            chkUseSSl.IsEnabled = true;
            txtPortNumber.IsEnabled = true;
        }
        #endregion

        /// <summary>
        /// Copies every saved field whatever the option, so the fields of options that are not
        /// selected keep their saved values. None leaves all radio buttons as they are.
        /// </summary>
        private void populateControls(EmailSettings MailSettings)
        {
            txtExchangeServer.Text = MailSettings.ExchangeServer;
            txtExchangeUserName.Text = MailSettings.ExchUserName;
            txtYourName.Text = MailSettings.SMTPYourName;
            txtEmailAdress.Text = MailSettings.SMTPEmailAddr;
            txtOutgoingMailServer.Text = MailSettings.SMTPOutgoingMailServer;
            txtSMTPUserName.Text = MailSettings.SMTPLogonUserName;
            txtPassword.Password = MailSettings.SMTPPassword;
            txtPortNumber.Text = MailSettings.PortNumber.ToString();
            chkUseSSl.IsChecked = MailSettings.useSSL;

            switch (MailSettings._MailServerOption)
            {
                case EmailSettings.MailServerOption.Exchange:
                    radExchangeServer.IsChecked = true;
                    break;
                case EmailSettings.MailServerOption.SMTP:
                    radSMTPServer.IsChecked = true;
                    break;
                case EmailSettings.MailServerOption.Outlook:
                    radMyOutlook.IsChecked = true;
                    break;
                // Office 365 is shown as SMTP with the checkbox ticked, and the two inputs are
                // disabled here directly, as chkUseOffice365_Checked does.
                case EmailSettings.MailServerOption.Office365:
                    radSMTPServer.IsChecked = true;
                    chkUseOffice365.IsChecked = true;
                    chkUseSSl.IsEnabled = false;
                    txtPortNumber.IsEnabled = false;
                    break;
            }
        }

        /// <summary>
        /// Exchange and None are not checked at all and return true with an empty summary. For
        /// Outlook the only check is whether Outlook is registered, and the method returns at once.
        /// For SMTP and Office 365 it writes a heading, then appends one line per failed field, so
        /// several errors are reported together.
        /// </summary>
        private bool validateDistSettingsInputs(out string validationSummary)
        {
            bool isValid = true;
            validationSummary = "";

            EmailSettings.MailServerOption option = getSelectedMailServerOption();

            if (option == EmailSettings.MailServerOption.Outlook)
            {
                if (!IsOutlookInstalled())
                {
                    validationSummary += LangResource.GetResValue("PUBLISHUI_UCPUBLISHINGDIRECTIVE_VALIDATEPUBDIRINPUTS_NO_OUTLOOK_PROFILE_EXISTS", "No Outlook Profile exists on this machine.\n\r");
                    return false;
                }
            }
            else if (option == EmailSettings.MailServerOption.SMTP || option == EmailSettings.MailServerOption.Office365)
            {
                validationSummary = LangResource.GetResValue("PUBLISHUI_UCPUBLISHINGDIRECTIVE_VALIDATEPUBDIRINPUTS_VALIDATIONSUMMARY", "Please correct the following errors before saving: \n\r\n\r");
                validationSummary += LangResource.GetResValue("PUBLISHUI_UCPUBLISHINGDIRECTIVE_VALIDATEPUBDIRINPUTS_SMTP_EXCHANGE", "SMTP/Exchange :\n\r");

                if (txtYourName.Text.Trim() == "")
                {
                    isValid = false;
                    validationSummary += LangResource.GetResValue("PUBLISHUI_UCPUBLISHINGDIRECTIVE_VALIDATEPUBDIRINPUTS_PLEASE_ENTER_YOUR_NAME", "Please enter in Your name.\n\r");
                }

                if (txtEmailAdress.Text.Trim() == "")
                {
                    isValid = false;
                    validationSummary += LangResource.GetResValue("PUBLISHUI_UCPUBLISHINGDIRECTIVE_VALIDATEPUBDIRINPUTS_PLEASE_ENTER_EMAIL_ADDRESS", "Please enter Email address.\n\r");
                }
                else if (!isValidEmailAddress(txtEmailAdress.Text.Trim()))
                {
                    isValid = false;
                    validationSummary += LangResource.GetResValue("PUBLISHUI_UCPUBLISHINGDIRECTIVE_VALIDATEPUBDIRINPUTS_PLEASE_ENTER_VALID_EMAIL_ADDRESS", "Please enter a valid email address.\n\r");
                }

                if (txtOutgoingMailServer.Text.Trim() == "")
                {
                    isValid = false;
                    validationSummary += LangResource.GetResValue("PUBLISHUI_UCPUBLISHINGDIRECTIVE_VALIDATEPUBDIRINPUTS_OUTGOING_MAIL_SERVER", "Please enter Outgoing mail server.\n\r");
                }
                else if (option == EmailSettings.MailServerOption.SMTP && !isValidOutgoingMailServer(txtOutgoingMailServer.Text.Trim()))
                {
                    isValid = false;
                    validationSummary += LangResource.GetResValue("PUBLISHUI_UCPUBLISHINGDIRECTIVE_VALIDATEPUBDIRINPUTS_OUTGOING_MAIL_SERVER_DOES_NOT_EXIST", "Outgoing mail server does not exist or cannot be reached.\n\r");
                }

                // The empty test uses the raw text, so spaces alone pass it. They then fail
                // TryParse and give 0, so "  " produces the invalid port message. A literal "0"
                // skips the parse and is accepted, as is any other text that parses to a non-zero
                // integer, negative values included.
                if (txtPortNumber.Text == "")
                {
                    isValid = false;
                    validationSummary += LangResource.GetResValue("PUBLISHUI_UCPUBLISHINGDIRECTIVE_VALIDATEPUBDIRINPUTS_ENTER_PORT_NUMBER", "Please enter a Port number.\n\r");
                }
                else if (txtPortNumber.Text.Trim() != "0")
                {
                    int portNumber = -1;
                    int.TryParse(txtPortNumber.Text, out portNumber);
                    if (portNumber == 0)
                    {
                        isValid = false;
                        validationSummary += LangResource.GetResValue("PUBLISHUI_UCPUBLISHINGDIRECTIVE_VALIDATEPUBDIRINPUTS_INVALID_PORT_NUMBER", "Invalid port number. Please re-enter!\n\r");
                    }
                }
            }

            return isValid;
        }

        /// <summary>
        /// Reachable means answering an ICMP echo within 1000 ms; the SMTP port itself is not
        /// tested. Any exception, such as a name that cannot be resolved, counts as unreachable.
        /// </summary>
        private bool isValidOutgoingMailServer(string Target)
        {
            try
            {
                Ping ping = new Ping();
                return ping.Send(Target, 1000).Status == IPStatus.Success;
            }
            catch
            {
                return false;
            }
        }

        private bool isValidEmailAddress(string email)
        {
            Regex emailPattern = new Regex(@"^[\w!#$%&'*+\-/=?\^_`{|}~]+(\.[\w!#$%&'*+\-/=?\^_`{|}~]+)*@((([\-\w]+\.)+[a-zA-Z]{2,4})|(([0-9]{1,3}\.){3}[0-9]{1,3}))$");
            return emailPattern.IsMatch(email);
        }

        /// <summary>
        /// Tries the version-independent ProgID first. Only if that is not registered does it
        /// search the current user's Office registry key for the highest numeric version and try
        /// the versioned ProgID.
        /// </summary>
        private bool IsOutlookInstalled()
        {
            Type outlookType = Type.GetTypeFromProgID("Outlook.Application", false);

            if (outlookType == null)
            {
                RegistryKey officeKey = null;
                try
                {
                    officeKey = Registry.CurrentUser.OpenSubKey(@"Software\Microsoft\Office", false);
                    if (officeKey != null)
                    {
                        double highestVersion = 0d;
                        foreach (string subKeyName in officeKey.GetSubKeyNames())
                        {
                            double version = 0d;
                            try
                            {
                                // Subkey names that are not numbers throw here and leave version
                                // at 0, so they never win. The en-US format makes "16.0" parse as
                                // 16 whatever the current culture.
                                version = Convert.ToDouble(subKeyName, CultureInfo.CreateSpecificCulture("en-US").NumberFormat);
                            }
                            catch
                            {
                            }

                            if (version > highestVersion)
                            {
                                highestVersion = version;
                            }
                        }
                        officeKey.Close();

                        if (highestVersion != 0d)
                        {
                            // ToString uses the current culture, so a decimal comma is turned back
                            // into a point. Version 16 becomes Outlook.Application.16, and 15.5
                            // under a comma culture becomes Outlook.Application.15.5.
                            outlookType = Type.GetTypeFromProgID("Outlook.Application." + highestVersion.ToString().Replace(",", "."), false);
                        }
                    }
                }
                catch
                {
                    // An exception anywhere in the search closes the key if it is open and leaves
                    // outlookType null, so Outlook is reported as missing.
                    if (officeKey != null)
                    {
                        officeKey.Close();
                    }
                }
            }

            return outlookType != null;
        }

        /// <summary>
        /// Checks Outlook, then Exchange, then SMTP, and returns the first one that is checked.
        /// SMTP with the Office 365 box ticked gives Office365, and None is returned when no radio
        /// button is checked. Value throws if a button's IsChecked is null.
        /// </summary>
        private EmailSettings.MailServerOption getSelectedMailServerOption()
        {
            if (radMyOutlook.IsChecked.Value)
            {
                return EmailSettings.MailServerOption.Outlook;
            }
            if (radExchangeServer.IsChecked.Value)
            {
                return EmailSettings.MailServerOption.Exchange;
            }
            if (radSMTPServer.IsChecked.Value)
            {
                if (chkUseOffice365.IsChecked.Value)
                {
                    return EmailSettings.MailServerOption.Office365;
                }
                return EmailSettings.MailServerOption.SMTP;
            }
            return EmailSettings.MailServerOption.None;
        }
    }
}

/*
 * Settings panel for outgoing mail (SMTP) and for the recipient lists used by update
 * notifications. The constructor fills the form from a SAU_Environment. Each save button validates
 * its own section, writes the form values onto a new SAU_Environment, calls StoreMe, and reports
 * the result in a localized message box. Recipient fields hold semicolon-separated addresses,
 * which are split, trimmed and checked one by one with a whole-string regex match. The test button
 * snapshots the stored settings, validates and saves both sections, and sends one test mail per
 * non-blank list through MailManager; if anything throws, it restores the snapshot.
 */
namespace PelvaNia.AT_AU.Console
{
    #region Namespaces

    using System;
    using System.Collections.Generic;
    using DevExpress.Xpf.Core;
    using DevExpress.Xpf.Editors;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Input;
    using Util;
    using System.Text.RegularExpressions;
    using System.Text;
    using System.Windows.Media;
    using Util.Resources;
    using Localization = Util.Resources.Localization;

    #endregion

    public partial class NotificationSetup : UserControl
    {
        #region Members and Variables
             
        /// <summary>
        /// Selectors for the recipient lists, passed to AddEmailsToList, ValidateMultipleEmail and
        /// the MailManager calls. Values 1 to 3 map to the three recipient text fields; 4 has no
        /// case in AddEmailsToList.
        /// </summary>
        private const int AVAILABLELIST = 1;
        private const int DOWNLOADEDLIST = 2;
        private const int INSTALLEDLIST = 3;
        private const int INVOICEAVAIL = 4;
        /// <summary>
        /// Product name and path placed into the test notifications sent by
        /// TestEmailSettings_Click.
        /// </summary>
        private const string TESTNAME = "Test Product";
        private const string TESTPATH = @"C:\TestPath\";
        
        /// <summary>
        /// Shared by the test-send path and GetWrongFormatEmails for building bodies, sending mail
        /// and reading recipient lists.
        /// </summary>
        readonly MailManager mailmanager = new MailManager();

        #endregion

        #region Constructor

        /// <summary>
        /// InitializeComponent must run first so the controls exist before the stored SMTP values
        /// and the three recipient lists are copied into them; the invoice list has no control on
        /// this form.
        /// </summary>
        public NotificationSetup()
        {
          InitializeComponent();

            SAU_Environment SAUEnvironment = new SAU_Environment(isAdmin:true);

            Server.Text = SAUEnvironment.smtp.server;
            Port.Text = SAUEnvironment.smtp.port;
            From.Text = SAUEnvironment.smtp.from;
            EnableSsl.IsChecked = SAUEnvironment.smtp.useSSL;
            UseCustCreds.IsChecked = SAUEnvironment.smtp.useCustomCredentials;
            user.Text = SAUEnvironment.smtp.credentials.User;
            passwordCredential.Text = SAUEnvironment.smtp.credentials.Password;

            UpdatesAvailable.Text = SAUEnvironment.emailnotification.available;
            UpdatesDownloaded.Text = SAUEnvironment.emailnotification.downloaded;
            UpdatesInstalled.Text = SAUEnvironment.emailnotification.installed;
        }

        #endregion

        #region Register Routines

        /// <summary>
        /// Looks up both keys and inserts the second text into the first as format argument {0},
        /// then shows it under the localized caption; the overload below shows a key's text
        /// unchanged.
        /// </summary>
        private static MessageBoxResult MyMessageBox(string messageid, string fieldid, MessageBoxButton button = MessageBoxButton.OK, MessageBoxImage image = MessageBoxImage.Information)
        {
            string pint = string.Format(Localization.GetString(messageid), Localization.GetString(fieldid));
            return (DXMessageBox.Show(pint, Localization.GetString("SageAdvisorUpdate"), button, image));
        }

        private static MessageBoxResult MyMessageBox(string messageid, MessageBoxButton button = MessageBoxButton.OK, MessageBoxImage image = MessageBoxImage.Information)
        {
            return (DXMessageBox.Show(Localization.GetString(messageid), Localization.GetString("SageAdvisorUpdate"), button, image));
        }

        private static bool ValidateEmail(string emailaddress)
        {
            const string regex = @"\w+([-+.]\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*";
            Regex r = new Regex(regex);
            Match m = r.Match(emailaddress);
            if (m.Success && m.Value.Equals(emailaddress))
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Puts a comma before every item, so ['a','b'] gives ',a,b' and an empty list gives an
        /// empty string.
        /// </summary>
        static string EmailListOnString(List<string> emails)
        {
            string emailsStr = string.Empty;
            foreach (string str in emails)
            {
                emailsStr += "," + str;
            }
            return emailsStr;
        }

        /// <summary>
        /// Cuts an exception's ToString text down to a short message. It keeps the text from the
        /// first 'Exception:' to the end of that line, since '.' stops at a line break, then
        /// deletes the markers below; with no 'Exception:' the result is empty. For example,
        /// 'System.Net.Mail.SmtpException: Failure sending mail.' becomes ' Failure sending mail.',
        /// which the caller trims.
        /// </summary>
        private static string GetErrorMessage(string errorMessage)
        {
            string returnValue = errorMessage;

            Regex regex = new Regex("Exception:.*");
            Match match = regex.Match(errorMessage);
            returnValue = match.Value.ToString();

            returnValue = Regex.Replace(returnValue, "SmtpException:", string.Empty);

            // Removes a fragment starting with 'at System'. The matched text is reused as the
            // pattern; when nothing matched, the pattern is empty and the replace leaves the text
            // unchanged.
            regex = new Regex("at System.*");
            match = regex.Match(returnValue);
            returnValue = Regex.Replace(returnValue, match.Value, string.Empty);
            returnValue = Regex.Replace(returnValue, "Learn more at", string.Empty);
            returnValue = Regex.Replace(returnValue, "Exception:", string.Empty);

            return returnValue;
        }

        /// <summary>
        /// Snapshot of the stored SMTP settings in a fixed order: server, port, from, SSL flag,
        /// custom-credentials flag, user, password. The flags become 'True'/'False' text. The
        /// restore in TestEmailSettings_Click depends on this order and on the count of 7.
        /// </summary>
        private static List<string> FillSMTPList()
        {
            List<string> smtp_List = new List<string>();

            SAU_Environment SAUEnvironment = new SAU_Environment(isAdmin: true);

            smtp_List.Add(SAUEnvironment.smtp.server);
            smtp_List.Add(SAUEnvironment.smtp.port);
            smtp_List.Add(SAUEnvironment.smtp.from);
            smtp_List.Add(SAUEnvironment.smtp.useSSL.ToString());
            smtp_List.Add(SAUEnvironment.smtp.useCustomCredentials.ToString());
            smtp_List.Add(SAUEnvironment.smtp.credentials.User);
            smtp_List.Add(SAUEnvironment.smtp.credentials.Password);

            return smtp_List;
        }

        /// <summary>
        /// Snapshot of the four stored recipient lists (available, downloaded, installed, invoices
        /// available), in the order and count of 4 that the restore in TestEmailSettings_Click
        /// indexes.
        /// </summary>
        private static List<string> FillEmailNotificationList()
        {
            List<string> emailnotification_List = new List<string>();

            SAU_Environment SAUEnvironment = new SAU_Environment(isAdmin: true);

            emailnotification_List.Add(SAUEnvironment.emailnotification.available);
            emailnotification_List.Add(SAUEnvironment.emailnotification.downloaded);
            emailnotification_List.Add(SAUEnvironment.emailnotification.installed);
            emailnotification_List.Add(SAUEnvironment.emailnotification.invoicesavailable);

            return emailnotification_List;
        }

        /// <summary>
        /// Checks server, port and from in that order, and stops at the first blank one with a
        /// single required-field message; whitespace counts as blank. User and password are
        /// required only when custom credentials are checked.
        /// </summary>
        private bool SMTPRequiredFieldsValidation()
        {
            if (string.IsNullOrWhiteSpace(this.Server.Text))
            {
                MyMessageBox("MsgFieldIsRequired", "Error_Server");
                return false;
            }

            if (string.IsNullOrWhiteSpace(this.Port.Text))
            {
                MyMessageBox("MsgFieldIsRequired", "Error_Port");
                return false;
            }

            if (string.IsNullOrWhiteSpace(this.From.Text))
            {
                MyMessageBox("MsgFieldIsRequired", "Error_From");
                return false;
            }

            // validate if the user field is checked 
            if (UseCustCreds.IsChecked.Value)
            {
                // validate if the user field is filled and not empty
                if (string.IsNullOrWhiteSpace(this.user.Text))
                {
                    MyMessageBox("MsgFieldIsRequired", "Error_User");
                    return false;
                }

                // validate if the passwordCredential field is filled and not empty
                if (string.IsNullOrWhiteSpace(this.passwordCredential.Text))
                {
                    MyMessageBox("MsgFieldIsRequired", "Error_Password");
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Required fields are checked first. Then the from field may hold at most one non-empty
        /// entry between semicolons, and its full text must pass ValidateEmail.
        /// </summary>
        private bool SmtpFormValidated()
        {
            if (!SMTPRequiredFieldsValidation())
            {
                return false;
            }
            else
            {
                // in case of the user have put more than one address for the from field
                if (this.From.Text.Contains(";"))
                {
                    List<string> FROMCheckEmails = new List<string>(this.From.Text.Split(';'));
                    FROMCheckEmails.Remove(string.Empty);
                    if (FROMCheckEmails.Count > 1)
                    {
                        MyMessageBox("MsgOnlyOneAddressInFromField");
                        return false;
                    }
                }

                // validate the from field format
                if (!ValidateEmail(this.From.Text))
                {
                    MyMessageBox("MsgEmailAddressValidate", this.From.Text);
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Writes the SMTP controls onto a fresh SAU_Environment and returns StoreMe's result; only
        /// the smtp part is assigned here.
        /// </summary>
        private bool SaveSMTPConfigurationInfo()
        {
            SAU_Environment SAUEnvironment = new SAU_Environment(isAdmin: true);

            SAUEnvironment.smtp.server = this.Server.Text;
            SAUEnvironment.smtp.port = this.Port.Text;
            SAUEnvironment.smtp.from = this.From.Text;
            SAUEnvironment.smtp.useSSL = EnableSsl.IsChecked.Value;
            SAUEnvironment.smtp.useCustomCredentials = UseCustCreds.IsChecked.Value;
            SAUEnvironment.smtp.credentials.User = this.user.Text;
            SAUEnvironment.smtp.credentials.Password = this.passwordCredential.Text;
            return (SAUEnvironment.StoreMe());
        }

        /// <summary>
        /// Saves only after validation succeeds; a failed check has already shown its own message,
        /// so nothing more is shown.
        /// </summary>
        private void SaveSMTPConfiguration_Click(object sender, RoutedEventArgs e)
        {
            if (SmtpFormValidated())
            {
                if (SaveSMTPConfigurationInfo())
                    DXMessageBox.Show(Localization.GetString("MsgSettingsSaved"), Localization.GetString("SageAdvisorUpdate"), MessageBoxButton.OK, MessageBoxImage.Asterisk);
                else
                    DXMessageBox.Show(Localization.GetString("MsgSettingsFailed"), Localization.GetString("SageAdvisorUpdate"), MessageBoxButton.OK, MessageBoxImage.Asterisk);
            }
        }

        /// <summary>
        /// Assigns the three recipient fields that have controls and returns StoreMe's result; the
        /// invoice list is not assigned here.
        /// </summary>
        private bool SaveMailConfigurationInfo()
        {
            SAU_Environment SAUEnvironment = new SAU_Environment(isAdmin: true);

            SAUEnvironment.emailnotification.available = this.UpdatesAvailable.Text;
            SAUEnvironment.emailnotification.downloaded = this.UpdatesDownloaded.Text;
            SAUEnvironment.emailnotification.installed = this.UpdatesInstalled.Text;
            return (SAUEnvironment.StoreMe());
        }

        /// <summary>
        /// Same flow as the SMTP save, but validated by FormValidated.
        /// </summary>
        private void SaveMailConfiguration_Click(object sender, RoutedEventArgs e)
        {
            if (FormValidated())
            {
                if (SaveMailConfigurationInfo())
                    DXMessageBox.Show(Localization.GetString("MsgSettingsSaved"), Localization.GetString("SageAdvisorUpdate"), MessageBoxButton.OK, MessageBoxImage.Asterisk);
                else
                    DXMessageBox.Show(Localization.GetString("MsgSettingsFailed"), Localization.GetString("SageAdvisorUpdate"), MessageBoxButton.OK, MessageBoxImage.Asterisk);
            }
        }

        /// <summary>
        /// True when the field holds any non-whitespace text. UpdatesFieldsRequired uses these
        /// checks, and they decide which test mails are sent.
        /// </summary>
        private bool IsAvailableNotNull()
        {
            if (string.IsNullOrWhiteSpace(this.UpdatesAvailable.Text))
                return false;
            else
                return true;
        }

        private bool IsDownloadedNotNull()
        {
            if (string.IsNullOrWhiteSpace(this.UpdatesDownloaded.Text))
                return false;
            else
                return true;
        }

        private bool IsInstalledNotNull()
        {
            if (string.IsNullOrWhiteSpace(this.UpdatesInstalled.Text))
                return false;
            else
                return true;
        }

        /// <summary>
        /// Checks the lists in a fixed order and stops at the first one holding a bad address,
        /// showing that list's message. For INVOICEAVAIL, AddEmailsToList returns an empty list,
        /// which ValidateMultipleEmail accepts.
        /// </summary>
        private bool FormValidated()
        {
            bool valid = false;

            if (!ValidateMultipleEmail(AVAILABLELIST))
            {
                MyMessageBox("MsgAvailableMultipleEmailAddressValidate");
            }
            else
            {
                if (!ValidateMultipleEmail(DOWNLOADEDLIST))
                {
                    MyMessageBox("MsgDownloadMultipleEmailAddressValidate");
                }
                else
                {
                    if (!ValidateMultipleEmail(INSTALLEDLIST))
                    {
                        MyMessageBox("MsgInstalledMultipleEmailAddressValidate");
                    }
                    else
                    {
                      if (!ValidateMultipleEmail(INVOICEAVAIL))
                      {
                        MyMessageBox("MsgInstalledMultipleEmailAddressValidate");
                      }
                      else
                      {
                        valid = true;
                      }
                    }
                }
            }

            return valid;
        }

        private List<string> AddEmailsToList(int listIndex)
        {
            List<string> emails = new List<string>();

            string emailAddresses = string.Empty;

            switch (listIndex)
            {
                case AVAILABLELIST:
                    emailAddresses = this.UpdatesAvailable.Text;
                    break;

                case DOWNLOADEDLIST:
                    emailAddresses = this.UpdatesDownloaded.Text;
                    break;

                case INSTALLEDLIST:
                    emailAddresses = this.UpdatesInstalled.Text;
                    break;

                default:
                    break;
            }

            if (emailAddresses != string.Empty)
            {
                emails = new List<string>(emailAddresses.Split(';'));
            }

            return emails;
        }

        /// <summary>
        /// Collects the trimmed entries that fail ValidateEmail, reading the list through
        /// MailManager instead of the form; only the first empty entry is dropped before the check.
        /// </summary>
        private List<string> GetWrongFormatEmails(int listIndex)
        {
            List<string> emails = mailmanager.addEmailsToList(listIndex);
            List<string> emailsToRemoveBecauseBadFormat = new List<string>();
            emails.Remove(string.Empty);

            foreach (string email in emails)
            {
                if (!ValidateEmail(email.Trim()))
                {
                    emailsToRemoveBecauseBadFormat.Add(email.Trim());
                }
            }

            return emailsToRemoveBecauseBadFormat;
        }

        private bool ValidateMultipleEmail(int listIndex)
        {
            List<string> emails = AddEmailsToList(listIndex);
            emails.Remove(string.Empty);

            foreach (string email in emails)
            {
                if (!ValidateEmail(email.Trim()))
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// At least one of the three recipient fields must be non-blank before a test; the invoice
        /// list does not count.
        /// </summary>
        private bool UpdatesFieldsRequired()
        {
            if (IsAvailableNotNull() || IsDownloadedNotNull() || IsInstalledNotNull())
            {
                return true;
            }
            else
            {
                DXMessageBox.Show(message: "At least one email address is required under Notification Type in order to test.",
                                  caption: "Sage Advisor Update",
                                  button: MessageBoxButton.OK,
                                  icon: MessageBoxImage.Error);
                return false;
            }
        }

        /// <summary>
        /// Snapshots are taken before anything is saved, so the catch block can put the earlier
        /// stored values back if a save or a send throws.
        /// </summary>
        private void TestEmailSettings_Click(object sender, RoutedEventArgs e)
        {
            List<string> smtp_List = FillSMTPList();
            List<string> emailnotification_List = FillEmailNotificationList();

            // The checks short-circuit, so at most one validation message appears and the later
            // checks are skipped once one fails.
            if ((SmtpFormValidated() && UpdatesFieldsRequired() && FormValidated()))
            {
                bool smtpdataformvalidated = SmtpFormValidated();
                bool emaildataformvalidated = FormValidated();

                try
                {
                    // save the information about smtp only if the information is correct 
                    if (smtpdataformvalidated)
                    {
                        SaveSMTPConfigurationInfo();
                    }

                    // save the information about email only if the information is correct 
                    if (emaildataformvalidated)
                    {
                        SaveMailConfigurationInfo();
                    }

                    if (smtpdataformvalidated && emaildataformvalidated)
                    {
                        SAU_Environment SAUConfigManager1 = new SAU_Environment(isAdmin: true);
                        SAUConfigManager1.ReadMe();

                        // send email notification about the test product available is returned
                        
                        if (IsAvailableNotNull())
                        {
                            // Each send uses the list's selector, the test name, the built body
                            // and TESTPATH. A throw here skips the remaining sends and the success
                            // message.
                            string returnbody = mailmanager.getBody(AVAILABLELIST, TESTNAME, null, string.Empty);
                            mailmanager.sendEmail(AVAILABLELIST, TESTNAME, returnbody, TESTPATH);
                        }

                        // send email notification about the test product downloaded is returned
                        if (IsDownloadedNotNull()) 
                        {
                            string returnbody = mailmanager.getBody(DOWNLOADEDLIST, TESTNAME, null, string.Empty);
                            mailmanager.sendEmail(DOWNLOADEDLIST, TESTNAME, returnbody, TESTPATH);
                        }

                        // send email notification about the test product installed is returned
                        if (IsInstalledNotNull())
                        {
                            string returnbody = mailmanager.getBody(INSTALLEDLIST, TESTNAME, null, string.Empty);
                            mailmanager.sendEmail(INSTALLEDLIST, TESTNAME, returnbody, TESTPATH);
                        }
                    }

                    // Reached only when no save or send threw.
                    DXMessageBox.Show(Localization.GetString("MsgSettingsSaveEmailSent"), Localization.GetString("SageAdvisorUpdate"), MessageBoxButton.OK, MessageBoxImage.Asterisk);
                }
                catch (Exception error)
                {
                    // Shortened exception text for the error box; see GetErrorMessage.
                    string errMsg = GetErrorMessage(error.ToString()).Trim();

                    SAU_Environment SAUEnvironment = new SAU_Environment(isAdmin: true);

                    // Puts back the values captured before the click. The count checks match the
                    // sizes the fill methods produce, and each section is stored on its own.
                    if (emailnotification_List != null && emailnotification_List.Count == 4)
                    {
                        SAUEnvironment.emailnotification.available = emailnotification_List[0];
                        SAUEnvironment.emailnotification.downloaded = emailnotification_List[1];
                        SAUEnvironment.emailnotification.installed = emailnotification_List[2];
                        SAUEnvironment.emailnotification.invoicesavailable = emailnotification_List[3];
                        SAUEnvironment.StoreMe();
                    }

                    if (smtp_List != null && smtp_List.Count == 7)
                    {
                        SAUEnvironment.smtp.server = smtp_List[0];
                        SAUEnvironment.smtp.port = smtp_List[1];
                        SAUEnvironment.smtp.from = smtp_List[2];
                        // Parses the 'True'/'False' text written by FillSMTPList.
                        SAUEnvironment.smtp.useSSL = Convert.ToBoolean(smtp_List[3]);
                        SAUEnvironment.smtp.useCustomCredentials = Convert.ToBoolean(smtp_List[4]);
                        SAUEnvironment.smtp.credentials.User = smtp_List[5];
                        SAUEnvironment.smtp.credentials.Password = smtp_List[6];
                        SAUEnvironment.StoreMe();
                    }

                    DXMessageBox.Show(message: errMsg, caption: "Sage Advisor Update",button: MessageBoxButton.OK, icon: MessageBoxImage.Error);
                }
                 
            }
        }

        /// <summary>
        /// Enables the credential fields with a transparent background when custom credentials are
        /// on; the unchecked handler disables them and greys them out. Their text is kept either
        /// way.
        /// </summary>
        private void UseCustCreds_Checked(object sender, RoutedEventArgs e)
        {
            user.IsEnabled = true;
            passwordCredential.IsEnabled = true;
            user.Background = new SolidColorBrush(Colors.Transparent);
            passwordCredential.Background = new SolidColorBrush(Colors.Transparent);
        }

        private void UseCustCreds_Unchecked(object sender, RoutedEventArgs e)
        {
            user.IsEnabled = false;
            passwordCredential.IsEnabled = false;
            user.Background = new SolidColorBrush(Colors.LightGray);
            passwordCredential.Background = new SolidColorBrush(Colors.LightGray);
        }
        #endregion
    }

    /// <summary>
    /// Editor that claims plain Enter while it is active in place, so the key goes to the editor;
    /// Ctrl+Enter and all other keys follow the base rule.
    /// </summary>
    public class RichTextEdit : TextEdit
    {
        protected override bool NeedsKey(Key key, ModifierKeys modifiers)
        {
            if (EditMode == EditMode.InplaceActive && key == Key.Return && (modifiers & ModifierKeys.Control) == 0)
                return true;

            return base.NeedsKey(key, modifiers);
        }
    }
}

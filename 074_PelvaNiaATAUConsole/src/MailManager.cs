using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Mail;
using System.Text;
using PelvaNia.AT_AU.Util;
using PelvaNia.AT_AU.Util.Resources;

namespace PelvaNia.AT_AU.Console
{
    /// <summary>
    /// Builds and sends the notification mails. The lists are numbered 1 available, 2 downloaded,
    /// 3 installed, 4 invoices; their recipients and the SMTP server come from the stored settings.
    /// </summary>
    public class MailManager
    {
        private static readonly string[] kinds = { string.Empty, "Available", "Downloaded", "Installed", "Invoice" };

        /// <summary>The list's recipients as stored, split on ';' without trimming.</summary>
        public List<string> addEmailsToList(int listIndex)
        {
            SAU_EmailNotification notification = new SAU_Environment(isAdmin: true).emailnotification;
            string addresses = listIndex == 1 ? notification.available
                : listIndex == 2 ? notification.downloaded
                : listIndex == 3 ? notification.installed
                : listIndex == 4 ? notification.invoicesavailable : string.Empty;
            return string.IsNullOrEmpty(addresses) ? new List<string>() : new List<string>(addresses.Split(';'));
        }

        /// <summary>
        /// Without updates, the list's test text. Otherwise the list's text, which shows the overall
        /// status, and one line per update.
        /// </summary>
        public string getBody(int listIndex, string productName, List<BindingProduct> updates, string status)
        {
            if (updates == null)
                return Localization.GetString("Mail_" + kinds[listIndex] + "_Body_Test");
            StringBuilder body = new StringBuilder(string.Format(Localization.GetString("Mail_" + kinds[listIndex] + "_Body"), productName, updates.Count, status));
            foreach (BindingProduct bp in updates)
                body.AppendLine().Append(bp.ProductName + " - " + bp.UpdateName + " " + bp.NewVersion);
            return body.ToString();
        }

        /// <summary>Sends the body, with the folder the updates are in, to every recipient of the list.</summary>
        public void sendEmail(int listIndex, string productName, string body, string path)
        {
            SAU_SMTP smtp = new SAU_Environment(isAdmin: true).smtp;
            using (MailMessage mail = new MailMessage())
            using (SmtpClient client = new SmtpClient(smtp.server, Convert.ToInt32(smtp.port)))
            {
                mail.From = new MailAddress(smtp.from);
                foreach (string address in addEmailsToList(listIndex))
                    if (!string.IsNullOrWhiteSpace(address))
                        mail.To.Add(address.Trim());
                mail.Subject = Localization.GetString("Mail_" + kinds[listIndex] + "_Subject") + ": " + productName;
                mail.Body = string.IsNullOrEmpty(path) ? body : body + Environment.NewLine + Localization.GetString("Location") + ": " + path;
                client.EnableSsl = smtp.useSSL;
                if (smtp.useCustomCredentials)
                    client.Credentials = new NetworkCredential(smtp.credentials.User, smtp.credentials.Password);
                client.Send(mail);
            }
        }
    }
}

// Stands in for the Redemption wrapper around Outlook's MAPI (the mail profile, its address book and
// its Outbox). There is no Outlook here: the profile's Outbox is a folder under the user's local
// application data, a sent message is written there as an .eml file, and the address book is empty.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Mail;

namespace RedemptionWrapperLibrary
{
    public class RedemptionWrapper
    {
        /// <summary>The folder the profile's messages go to.</summary>
        public static string OutboxFolder =>
            Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Outlook", "Outbox");

        /// <summary>Sends an HTML message with its attachments from the profile's own address.</summary>
        public void SendEmail(IEnumerable<string> to, IEnumerable<string> cc, IEnumerable<string> bcc, string subject, string body, string[] attachments)
        {
            var message = new MailMessage { From = new MailAddress(Environment.UserName + "@" + Environment.MachineName), Subject = subject, Body = body, IsBodyHtml = true };
            foreach (var a in to) if (a.Trim().Length > 0) message.To.Add(a.Trim());
            foreach (var a in cc) if (a.Trim().Length > 0) message.CC.Add(a.Trim());
            foreach (var a in bcc) if (a.Trim().Length > 0) message.Bcc.Add(a.Trim());
            foreach (var f in attachments) message.Attachments.Add(new Attachment(new MemoryStream(File.ReadAllBytes(f)), Path.GetFileName(f)));
            Directory.CreateDirectory(OutboxFolder);
            new SmtpClient { DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory, PickupDirectoryLocation = OutboxFolder }.Send(message);
        }

        /// <summary>The address book picker: the profile holds no addresses, so nobody is picked.</summary>
        public List<string> GetMapiRecipients(IntPtr ownerHandle, string caption) => new List<string>();
    }
}

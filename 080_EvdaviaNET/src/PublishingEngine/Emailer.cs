/*
 * Builds an email from Excel worksheets and sends it through the mail route chosen in
 * EmailSettings: SMTP, a MAPI/Outlook route through the Redemption wrapper, or Office 365 with an
 * access token. Each route looks up the workbook that owns the first worksheet and fills Excel
 * values into the subject, body, recipients and attachment file name with the string parser. It
 * converts the RTF body to HTML and has FilePublisher write the attachments to a local temp
 * folder. The workbook COM reference is released unless the AppDomain marks a COM publish. The
 * message is then sent and the temp files are deleted.
 */
using Evdavia.NET.Publishing;
using Evdavia.NET.Publishing.Interfaces;

using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Net.Mail;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using Evdavia.NET.ExcelStringParser;
using _msg = System.Net.Mail.MailMessage;
using System.Net;
using RedemptionWrapperLibrary;

namespace Evdavia.NET.PublishingEngine
{
    public class Emailer
    {
        private EmailMessage _email;
        /// <summary>
        /// Serves as the source for the attachments and, through its first element, as the way to
        /// reach the workbook for value substitution. The SMTP, MAPI and Office 365 routes all need
        /// at least one sheet.
        /// </summary>
        private List<Object> _excelWorkSheets;

        public Emailer(EmailMessage Email, List<Object> excelWorksheets)
        {
            _excelWorkSheets = excelWorksheets;
            _email = Email;
        }

        /// <summary>
        /// Send the email
        /// </summary>
        public void Send()
        {
            EmailSettings settings = new EmailSettings("");

            // Exchange and an unset option only show a message box; nothing is sent and no
            // exception is raised.
            switch (settings._MailServerOption)
            {
                case EmailSettings.MailServerOption.Exchange:
                    MessageBox.Show("Exchange Email Not Yet Supported", "Email Error");
                    break;
                case EmailSettings.MailServerOption.SMTP:
                    sendMailSMTP(settings);
                    break;
                case EmailSettings.MailServerOption.MAPIorOutlook:
                    SendMailMAPI(settings);
                    break;
                case EmailSettings.MailServerOption.Outlook365:
                    sendMailOutlook365(settings);
                    break;
                default:
                    MessageBox.Show("No Email Settings Defined", "Email Error");
                    break;
            }
        }

        /// <summary>
        /// Office 365 route: needs a non-empty SMTPOutgoingMailServer, which is passed as the first
        /// argument to Office365Utils.GetToken together with the SMTP user name and password.
        /// </summary>
        private void sendMailOutlook365(EmailSettings settings)
        {
            if (string.IsNullOrEmpty(settings.SMTPOutgoingMailServer))
            {
                MessageBox.Show("No Office 365 Settings Defined", "Office 365 Error");
                return;
            }
            // IsCOMPublish is an AppDomain-wide flag. When it is absent or false, the route
            // releases the workbook COM object, forces a garbage collection and calls DoEvents.
            // When it is true, all three steps are skipped.
            bool isCOMPublish = false;
            if (AppDomain.CurrentDomain.GetData("IsCOMPublish") != null)
                isCOMPublish = (bool)AppDomain.CurrentDomain.GetData("IsCOMPublish");

            List<string> tempAttachments = null;


            string fromEmail = settings.SMTPEmailAddr;
            string mailServer = settings.SMTPOutgoingMailServer;
            string username = settings.SMTPLogonUserName;
            string password = settings.SMTPPassword;
            int port = settings.PortNumber;                        

            GraphMessage message;

            Parser Ps = new Parser();
            // A late-bound read of the Parent property on the first worksheet gets its workbook.
            // An empty worksheet list throws here, before anything is built.
            object workbook = _excelWorkSheets[0].GetType().InvokeMember("Parent", System.Reflection.BindingFlags.GetProperty, null, _excelWorkSheets[0], null);
            try
            {
                var subject = _email.Subject;
                // The workbook is passed by ref, so the parser may replace the reference that the
                // finally block later releases.
                subject = Ps.SubStituteExcelValues(subject, ref workbook);
                var body = Ps.SubStituteExcelValues(_email.Body, ref workbook);
                body = new Converter.RTFToHTML().ConvertWithItensoConverter(body);
                var to = _email.To;
                to = Ps.SubStituteExcelValues(to, ref workbook);
                var bcc = _email.BCC;
                bcc = Ps.SubStituteExcelValues(bcc, ref workbook);
                var cc = _email.CC;
                cc = Ps.SubStituteExcelValues(cc, ref workbook);
                message = new GraphMessage(subject, body, to, cc, bcc, fromEmail, fromEmail);

                // The substituted name is written back into _email.FileDetails, the same object
                // CreateTemporaryAttachments hands to FilePublisher, so this step must come before
                // the attachments are created. A second send therefore starts from the already
                // substituted name.
                string ftpServerReference = _email.FileDetails.FileName;
                ftpServerReference = Ps.SubStituteExcelValues(ftpServerReference, ref workbook);
                _email.FileDetails.FileName = ftpServerReference;

                tempAttachments = CreateTemporaryAttachments();
                if ( tempAttachments.Count > 0 )
                {
                    foreach ( string tempAttachment in tempAttachments )
                    {
                        message.AddAttachment(tempAttachment);
                    }
                }

            }
            catch
            {
                throw;
            }
            finally
            {
                // Runs whether or not preparation failed. The attachments are already written by
                // now, so releasing the workbook does not affect them.
                if (!isCOMPublish)
                {
                    if (workbook != null)
                    {
                        //// Properly dispose of the COM object
                        Marshal.ReleaseComObject(workbook);
                        Marshal.FinalReleaseComObject(workbook);
                    }
                    // Call the garbage collector
                    GC.Collect();
                    GC.WaitForPendingFinalizers();
                    workbook = null;
                }
            }

            try
            {
                // Sets TLS 1.2 process-wide through ServicePointManager before the token request.
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
                // Result blocks until the token request and then the send complete. Their failures
                // arrive wrapped in an AggregateException, which is why the catch shows the inner
                // message when there is one.
                string accessToken = Office365Utils.GetToken(mailServer, username, password).Result.Access_Token;
                bool isSucceeded = message.Send(accessToken).Result;
            }
            catch (Exception exp)
            {
                // Send failures are only shown in a message box, not rethrown, so the cleanup
                // below still runs.
                if (exp.InnerException == null)
                    MessageBox.Show(exp.Message);
                else
                    MessageBox.Show(exp.InnerException.Message, exp.Message);
            }


            // Deletes each temp attachment after the send attempt, whether or not it succeeded.
            if (tempAttachments != null && tempAttachments.Count > 0)
            {
                if (!isCOMPublish)
                    Application.DoEvents(); // make sure emailer can open all the files to attach, .net 4.0 gave me a problem without this.
                foreach (string tempFile in tempAttachments)
                {
                    if (System.IO.File.Exists(tempFile))
                        System.IO.File.Delete(tempFile);
                }
            }

        }



        /// <summary>
        /// MAPI/Outlook route: collects the substituted fields as strings and passes them, with the
        /// attachment paths, to the Redemption wrapper.
        /// </summary>
        private void SendMailMAPI(EmailSettings settings)
        {
            string mailServer = settings.SMTPOutgoingMailServer;
            string username = settings.SMTPLogonUserName;
            string password = settings.SMTPPassword;
            int port = settings.PortNumber;
            string _toAddr = "";
            string _body = "";
            string _subject = "";
            string _cc = "";
            string _bcc = "";
            List<string> tempAttachments = new List<string>();
            bool isCOMPublish = false;
            //make sure this Publisher is not being called via Out of process COM
            if (AppDomain.CurrentDomain.GetData("IsCOMPublish") != null)
                isCOMPublish = (bool)AppDomain.CurrentDomain.GetData("IsCOMPublish");

            Evdavia.NET.ExcelStringParser.Parser Ps = new Evdavia.NET.ExcelStringParser.Parser();
            object workbook = _excelWorkSheets[0].GetType().InvokeMember("Parent", System.Reflection.BindingFlags.GetProperty, null, _excelWorkSheets[0], null);
            try
            {
                // Unlike the other routes, the file name is substituted and the attachments are
                // created before the subject and recipients.
                string ftpServerReference = _email.FileDetails.FileName;
                ftpServerReference = Ps.SubStituteExcelValues(ftpServerReference, ref workbook);
                _email.FileDetails.FileName = ftpServerReference;

                tempAttachments = CreateTemporaryAttachments();

                _subject = _email.Subject;
                _subject = Ps.SubStituteExcelValues(_subject, ref workbook);
                _body = Ps.SubStituteExcelValues(_email.Body, ref workbook);
                _body = new Converter.RTFToHTML().ConvertWithItensoConverter(_body);
                _toAddr = _email.To;
                _toAddr = Ps.SubStituteExcelValues(_toAddr, ref workbook);
                _cc = _email.CC;
                _cc = Ps.SubStituteExcelValues(_cc, ref workbook);
                _bcc = _email.BCC;
                _bcc = Ps.SubStituteExcelValues(_bcc, ref workbook);
            }
            catch
            {
                throw;
            }
            finally
            {
                if (!isCOMPublish)
                {
                    if (workbook != null)
                    {
                        //// Properly dispose of the COM object
                        Marshal.ReleaseComObject(workbook);
                        Marshal.FinalReleaseComObject(workbook);
                    }
                    // Call the garbage collector
                    GC.Collect();
                    GC.WaitForPendingFinalizers();
                    workbook = null;
                }
            }

            // Runs after the workbook is released and outside the try, so an exception from the
            // wrapper propagates to the caller.
            SendMailViaRedemption(_toAddr,_cc,_bcc, _subject,_body, tempAttachments.ToArray());

            if (!isCOMPublish)
                Application.DoEvents(); // make sure emailer can open all the files to attach, .net 4.0 gave me a problem without this.
            // File.Delete does nothing for a file that no longer exists, so no existence check is
            // made here.
            if (tempAttachments.Count > 0)
            {
                foreach (string tempFile in tempAttachments)
                {
                    System.IO.File.Delete(tempFile);
                }
            }
        }

        private void SendMailViaRedemption(string to, string cc,string bcc, string subject, string subBody, string[] attachments)
        {
            RedemptionWrapper redemptionWrapper = new RedemptionWrapper();
            var toAddresses = SplitStringToArray(';', to);
            var ccAddresses = SplitStringToArray(';', cc);
            var bccAddresses = SplitStringToArray(';', bcc);
            redemptionWrapper.SendEmail(toAddresses, ccAddresses, bccAddresses, subject, subBody, attachments);
        }

        /// <summary>
        /// Null or empty input gives an empty sequence instead of one empty entry. Otherwise Split
        /// keeps blanks and spaces, so 'a; b;' yields 'a', ' b' and an empty string.
        /// </summary>
        IEnumerable<string> SplitStringToArray(char delimiter, string input)
        {
            if (string.IsNullOrEmpty(input))
                return Enumerable.Empty<string>();
            else
                return input.Split(delimiter);
        }

        /// <summary>
        /// SMTP route: configures SmtpClient from the settings, builds a MailMessage with
        /// substituted fields and in-memory attachments, then sends it once.
        /// </summary>
        private void sendMailSMTP(EmailSettings settings)
        {
            if (string.IsNullOrEmpty(settings.SMTPOutgoingMailServer))
            {
                MessageBox.Show("No SMTP Settings Defined", "SMTP Error");
                return;
            }
            //make sure this Publisher is not being called via Out of process COM
            bool isCOMPublish = false;
            if (AppDomain.CurrentDomain.GetData("IsCOMPublish") != null)
                isCOMPublish = (bool)AppDomain.CurrentDomain.GetData("IsCOMPublish");

            List<string> tempAttachments = null;

            string fromEmail = settings.SMTPEmailAddr;
            string mailServer = settings.SMTPOutgoingMailServer;
            string username = settings.SMTPLogonUserName;
            string password = settings.SMTPPassword;
            int port = settings.PortNumber;




            SmtpClient client = new SmtpClient(mailServer);
            client.Port = port;
            // With useSSL, the client uses SSL and the process-wide protocol is set to TLS 1.2.
            // Otherwise neither is changed.
            if (settings.useSSL)
            {
                client.EnableSsl = true;
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;               
            }
            // Credentials are set only when a user name is given; an empty name leaves the
            // client's default credential setting.
            if (!string.IsNullOrEmpty(username))
            {
                client.UseDefaultCredentials = false;
                client.Credentials = new NetworkCredential(username, password);
            }


            //Define Variables used in the Editor.
            Parser Ps = new Parser();
            object workbook = _excelWorkSheets[0].GetType().InvokeMember("Parent", System.Reflection.BindingFlags.GetProperty, null, _excelWorkSheets[0], null);
            MailMessage message = new MailMessage();

            try
            {
                // The From address is parsed first, so an invalid configured address throws a
                // FormatException before any attachment is written.
                message.From = new System.Net.Mail.MailAddress(fromEmail);

                string ftpServerReference = _email.FileDetails.FileName;
                ftpServerReference = Ps.SubStituteExcelValues(ftpServerReference, ref workbook);
                _email.FileDetails.FileName = ftpServerReference;


                tempAttachments = CreateTemporaryAttachments();
                if (tempAttachments.Count > 0)
                {
                    foreach (string tempAttachment in tempAttachments)
                    {
                        FileInfo attachedFile = new FileInfo(tempAttachment);
                        // Each file is read fully into a MemoryStream, so the message holds the
                        // bytes itself and the temp files can be deleted after sending.
                        MemoryStream stream = new MemoryStream(System.IO.File.ReadAllBytes(tempAttachment));
                        message.Attachments.Add(new Attachment(stream, attachedFile.Name));
                    }
                }

                var subject = _email.Subject;
                subject = Ps.SubStituteExcelValues(subject, ref workbook);
                message.Subject = subject;

                var body = Ps.SubStituteExcelValues(_email.Body, ref workbook);
                Converter.RTFToHTML conn = new Converter.RTFToHTML();
                // IsBodyHtml is set because the RTF body is converted to HTML next.
                message.IsBodyHtml = true;
                body = conn.ConvertWithItensoConverter(body);
                message.Body = body;

                var to = _email.To;
                to = Ps.SubStituteExcelValues(to, ref workbook);
                // Splits on ';', trims each entry and skips blanks, so 'a; b ;' adds a and b. A
                // single address without ';' is trimmed and added if it is not blank.
                if (!string.IsNullOrEmpty(to) && to.Contains(';'))
                {
                    foreach (string toEmailString in to.Split(';'))
                    {
                        if (toEmailString.Trim().Length > 0) message.To.Add(toEmailString.Trim());
                    }
                }
                else if (to.Trim().Length > 0)
                {
                    message.To.Add(to.Trim());
                }
                

                var bcc = _email.BCC;
                bcc = Ps.SubStituteExcelValues(bcc, ref workbook);
                // BCC and CC follow the same splitting, except that a null or empty value is
                // skipped before any trimming.
                if (!string.IsNullOrEmpty(bcc))
                {
                    if (!string.IsNullOrEmpty(bcc) && bcc.Contains(';'))
                    {
                        foreach (string bccEmailString in bcc.Split(';'))
                        {
                            if (bccEmailString.Trim().Length > 0) message.Bcc.Add(bccEmailString.Trim());
                        }
                    }
                    else if (bcc.Trim().Length > 0)
                    {
                        message.Bcc.Add(bcc.Trim());
                    }
                }

                var cc = _email.CC;
                cc = Ps.SubStituteExcelValues(cc, ref workbook);
                if (!string.IsNullOrEmpty(cc))
                {
                    if (cc.Contains(';'))
                    {
                        foreach (string ccEmailString in cc.Split(';'))
                        {
                            if (ccEmailString.Trim().Length > 0) message.CC.Add(ccEmailString.Trim());
                        }
                    }
                    else if (cc.Trim().Length > 0)
                    {
                        message.CC.Add(cc.Trim()); 
                    }
                }
            }
            catch
            {
                throw;
            }
            finally
            {
                // The workbook is released before sending; by this point the message already holds
                // all of its text and attachment bytes.
                if (!isCOMPublish)
                {
                    if (workbook != null)
                    {
                        //// Properly dispose of the COM object
                        Marshal.ReleaseComObject(workbook);
                        Marshal.FinalReleaseComObject(workbook); 
                    }
                    // Call the garbage collector
                    GC.Collect();
                    GC.WaitForPendingFinalizers();
                    workbook = null;
                }
            }

            //This section is outtside of the 'try' on prurpose.  It will not sql out in some cases.
            try
            {
                client.Send(message);                    
            }
            catch (Exception exp)
            {
                // Send errors are only shown to the user, not rethrown, and the temp files are
                // still deleted below.
                if (exp.InnerException == null)
                    MessageBox.Show(exp.Message);
                else
                    MessageBox.Show(exp.InnerException.Message, exp.Message);
            }


            if (tempAttachments != null && tempAttachments.Count > 0)
            {
                if (!isCOMPublish)
                    Application.DoEvents(); // make sure emailer can open all the files to attach, .net 4.0 gave me a problem without this.
                foreach (string tempFile in tempAttachments)
                {
                    if (System.IO.File.Exists(tempFile))
                        System.IO.File.Delete(tempFile);
                }
            }


        }

        /// <summary>
        /// Writes the attachments into the local app-data Evdavia\Temp folder, using the same file
        /// settings as a folder publish.
        /// </summary>
        private List<string> CreateTemporaryAttachments()
        {
            // Reuses the email's own FileDetails object, so the substituted FileName and the
            // format and split settings apply to the attachments.
            DirectoryFileSaveDirective tempAttachment = new DirectoryFileSaveDirective();
            tempAttachment.FileDetails = _email.FileDetails;

            // A fixed folder under local application data. FilePublisher creates it if it is
            // missing, and because its file names carry no timestamp, a file with the same name is
            // overwritten.
            tempAttachment.Location = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + @"\Evdavia\Temp";
            FilePublisher tempAttachmntPub = new FilePublisher(tempAttachment, _excelWorkSheets);
            // Returns the written paths: one combined file, or one per visible sheet.
            return tempAttachmntPub.Publish();
        }
    }
}

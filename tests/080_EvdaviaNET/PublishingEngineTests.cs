using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;
using Evdavia.NET.Publishing;
using Evdavia.NET.Publishing.Interfaces;
using Evdavia.NET.PublishingEngine;
using Microsoft.Office.Interop.Excel;
using Xunit;

namespace Evdavia.NET.PublishingEngine.Tests
{
    public class PublishingEngineTests : IDisposable
    {
        private readonly string _dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
        private readonly string _repo, _out;
        private readonly Application _app = new Application();
        private readonly Workbook _book;
        private readonly string _settingsFile = EmailSettings.GetFilePath();
        private readonly string _settingsBefore;

        public PublishingEngineTests()
        {
            _repo = Path.Combine(_dir, "repo");
            _out = Path.Combine(_dir, "out");
            Directory.CreateDirectory(_out);
            _settingsBefore = File.Exists(_settingsFile) ? File.ReadAllText(_settingsFile) : null;

            _book = _app.Workbooks.Add();
            var income = (Worksheet)_book.Worksheets[1];
            income.Name = "Income";
            income.Range["A1:B2"].Value = new object[,] { { "Sales", 1200.0 }, { "Costs", 700.0 } };
            income.Range["B3"].Value = 500.0;
            var balance = (Worksheet)_book.Worksheets.Add(After: income);
            balance.Name = "Balance";
            balance.Range["A1"].Value = "Assets";
            var notes = (Worksheet)_book.Worksheets.Add(After: balance);
            notes.Name = "Notes";
            notes.Visible = XlSheetVisibility.xlSheetHidden;
            _book.Names.Add("ENG_BI_REPOS_PATH", "=\"" + _repo + "\"");
        }

        public void Dispose()
        {
            _app.Quit();
            if (_settingsBefore == null) File.Delete(_settingsFile); else File.WriteAllText(_settingsFile, _settingsBefore);
            Directory.Delete(_dir, true);
        }

        // The directive folder as the validator and the add-in build it from the workbook's name.
        private string DirectivePath(string name) => _repo + "\\Distribution\\\\" + name + ".rul";

        private PublishingDirective SaveDirective(string name, Action<PublishingDirective> setup)
        {
            new PublishingDirectivesManager(_repo + "\\Distribution\\");
            var d = new PublishingDirective();
            setup(d);
            d.Save(DirectivePath(name));
            return new PublishingDirective(DirectivePath(name));
        }

        private void Link(params string[] sheetAndDirective)
        {
            var info = new WorkbookPublishingInfo(_book);
            for (int i = 0; i < sheetAndDirective.Length; i += 2)
                info.PublishingDirectiveLinks.Add(new WorksheetPublishingDirectiveLink { SheetName = sheetAndDirective[i], PublishingDirectiveName = sheetAndDirective[i + 1] });
            info.Save();
        }

        private void MailSettings(EmailSettings.MailServerOption option, int port = 25)
        {
            var es = new EmailSettings { SMTPOutgoingMailServer = "127.0.0.1", PortNumber = port, SMTPEmailAddr = "reports@example.com", _MailServerOption = option };
            es.Save();
        }

        private static void Email(PublishingDirective d, string to, string cc = "")
        {
            d.EmaileDirective.isEnabled = true;
            d.EmaileDirective.To = to;
            d.EmaileDirective.CC = cc;
            d.EmaileDirective.Subject = "Profit [CELLVALUE(Income!B3)]";
            d.EmaileDirective.Body = @"{\rtf1\ansi Sales were [CELLVALUE(Income!B1)].\par}";
            d.EmaileDirective.FileDetails.FileName = "Report";
            d.EmaileDirective.FileDetails.DistributeSeparateDocs = true;
            d.EmaileDirective.FileDetails.Format = new eFileFormatInfo(eFileFormat.xlsx);
        }

        [Fact]
        public void GoodDirectivesValidateWithoutAReport()
        {
            MailSettings(EmailSettings.MailServerOption.Office365);
            SaveDirective("Monthly", d =>
            {
                Email(d, "ann@example.com; bob.smith@example.co.za");
                d.DirectoryDirective.isEnabled = true;
                d.DirectoryDirective.Location = _out;
            });
            Link("Income", "Monthly", "Balance", "Monthly");

            Assert.Equal("", new PublishValidater().GetValidateDistributionInstructions(_book));
        }

        [Theory]
        [InlineData(EmailSettings.MailServerOption.Office365, true)]
        [InlineData(EmailSettings.MailServerOption.SMTP, false)]
        public void BadAddressesAreReportedOnlyForOffice365(EmailSettings.MailServerOption option, bool reported)
        {
            MailSettings(option);
            SaveDirective("Weekly", d => Email(d, "ann@example.com; not-an-address", "carl@example"));
            Link("Income", "Weekly");

            string report = new PublishValidater().GetValidateDistributionInstructions(_book);

            Assert.True(reported == report.Contains("Weekly:\r\n      not-an-address\r\n     carl@example"), report);
            Assert.DoesNotContain("ann@example.com", report);
        }

        [Fact]
        public void MissingSheetFolderAndRecipientsAreReportedAndTheDeadLinkDropped()
        {
            MailSettings(EmailSettings.MailServerOption.SMTP);
            SaveDirective("Quarterly", d =>
            {
                Email(d, "[CELLVALUE(Income!D9)]");
                d.DirectoryDirective.isEnabled = true;
                d.DirectoryDirective.Location = Path.Combine(_dir, "missing");
            });
            Link("Income", "Quarterly", "Gone", "Quarterly");

            string report = new PublishValidater().GetValidateDistributionInstructions(_book);

            Assert.Contains("do not exist or may have been deleted and have been removed from the Select Instruction(s) list:\r\n- Gone", report);
            Assert.Contains("have no email recipients - emails will not be sent:\r\n\r\nQuarterly", report);
            Assert.Contains("could not be found:\r\n\r\nQuarterly", report);
            Assert.Single(new WorkbookPublishingInfo(_book).PublishingDirectiveLinks);
        }

        [Fact]
        public void AWorkbookWithoutTheRepositoryNameCannotBeValidated()
        {
            _book.Names.Item("ENG_BI_REPOS_PATH").Delete();
            var ex = Assert.Throws<Exception>(() => new PublishValidater().GetValidateDistributionInstructions(_book));
            Assert.Equal("ENG_BI_REPOS_PATH named range does not exist", ex.Message);
        }

        [Fact]
        public void SheetsArePublishedToTheFolderAndEmailedToTheMailServer()
        {
            using (var smtp = new SmtpListener())
            {
                MailSettings(EmailSettings.MailServerOption.SMTP, smtp.Port);
                var directive = SaveDirective("Monthly", d =>
                {
                    Email(d, "ann@example.com;bob@example.com");
                    d.DirectoryDirective.isEnabled = true;
                    d.DirectoryDirective.Location = _out;
                    d.DirectoryDirective.FileDetails.FileName = "Report";
                    d.DirectoryDirective.FileDetails.DistributeSeparateDocs = true;
                    d.DirectoryDirective.FileDetails.Format = new eFileFormatInfo(eFileFormat.xlsx);
                });

                // The way the core program hands sheets to the engine.
                var publisher = new Publisher(directive);
                var status = new List<string>();
                publisher.Status += s => status.Add(s);
                foreach (Worksheet ws in _book.Worksheets) publisher.AddToCOMWorksheetList(ws);
                publisher.PublishCOMWorksheetList();

                Assert.False(publisher.ErrorsOccurred, publisher.DetailedErrors);
                Assert.Equal(new[] { "Publishing [Monthly] to " + _out, "Emailing [Monthly]" }, status);
                Assert.True(File.Exists(_out + "\\Report_Income.xlsx"));
                Assert.True(File.Exists(_out + "\\Report_Balance.xlsx"));
                Assert.False(File.Exists(_out + "\\Report_Notes.xlsx"));
                string reopened = Path.Combine(_dir, "copy.xlsx");
                File.WriteAllBytes(reopened, File.ReadAllBytes(_out + "\\Report_Income.xlsx"));
                var copy = _app.Workbooks.Open(reopened);
                Assert.Equal(500.0, ((Worksheet)copy.Worksheets[1]).Range["B3"].Value);

                string mail = smtp.Received.Wait(5000) ? smtp.Received.Result : "";
                Assert.Contains("RCPT TO:<ann@example.com>", mail);
                Assert.Contains("RCPT TO:<bob@example.com>", mail);
                Assert.Contains("Subject: Profit 500", mail);
                Assert.Contains("Report_Income.xlsx", mail);
                Assert.Contains("Report_Balance.xlsx", mail);
            }
        }

        [Fact]
        public void AFailingPartIsRecordedAndTheOthersStillRun()
        {
            var directive = SaveDirective("Upload", d =>
            {
                d.FTPDirective.isEnabled = true;
                d.FTPDirective.Server = "127.0.0.1:1";
                d.FTPDirective.FileDetails.FileName = "Report";
                d.FTPDirective.FileDetails.DistributeSeparateDocs = true;
                d.FTPDirective.FileDetails.Format = new eFileFormatInfo(eFileFormat.html);
                d.DirectoryDirective.isEnabled = true;
                d.DirectoryDirective.Location = _out;
                d.DirectoryDirective.FileDetails.FileName = "Report";
                d.DirectoryDirective.FileDetails.Format = new eFileFormatInfo(eFileFormat.xlsx);
            });

            var publisher = new Publisher(directive);
            publisher.Publish(new List<object> { _book.Worksheets["Income"], _book.Worksheets["Balance"] });

            Assert.True(File.Exists(_out + "\\Report.xlsx"));
            Assert.True(publisher.ErrorsOccurred);
            Assert.StartsWith("Uploading [Upload] to 127.0.0.1:1: ", publisher.Errors);
        }
    }
}

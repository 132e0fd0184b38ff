using Evdavia.NET.Publishing;
using System;
using System.Collections.Generic;

namespace Evdavia.NET.PublishingEngine
{
    /// <summary>
    /// Publishes worksheets by one distribution directive: saved to its folder, e-mailed and sent by
    /// FTP, each only when enabled. A part that fails is recorded in Errors and DetailedErrors and
    /// the other parts still run.
    /// </summary>
    public class Publisher
    {
        public delegate void StatusEventHandler(string Value);
        public event StatusEventHandler Status;

        private PublishingDirective _directive;
        private List<object> _COMWorksheets = new List<object>();

        public Publisher(PublishingDirective Directive)
        {
            _directive = Directive;
        }

        public bool ErrorsOccurred { get; private set; }
        public string Errors { get; private set; } = "";
        public string DetailedErrors { get; private set; } = "";

        public void Publish(object ExcelWorksheet)
        {
            Publish(new List<object> { ExcelWorksheet });
        }

        public void Publish(List<object> ExcelWorksheets)
        {
            string name = PublishValidater.GetDirectiveNameFromFileName(_directive.File);

            if (_directive.DirectoryDirective.isEnabled)
                Run(string.Format(LangResource.GetResValue("PUBENG_STATUS_PUBLISHING_FILES", "Publishing [{0}] to {1}"), name, _directive.DirectoryDirective.Location),
                    () => new FilePublisher((DirectoryFileSaveDirective)_directive.DirectoryDirective, ExcelWorksheets).Publish());

            if (_directive.EmaileDirective.isEnabled)
                Run(string.Format(LangResource.GetResValue("PUBENG_STATUS_SENDING_EMAIL", "Emailing [{0}]"), name),
                    () => new Emailer((EmailMessage)_directive.EmaileDirective, ExcelWorksheets).Send());

            if (_directive.FTPDirective.isEnabled)
                Run(string.Format(LangResource.GetResValue("PUBENG_STATUS_SENDING_FTP", "Uploading [{0}] to {1}"), name, _directive.FTPDirective.Server),
                    () => new FTPPublisher((FTPDirective)_directive.FTPDirective, ExcelWorksheets).Publish());
        }

        private void Run(string status, Action publish)
        {
            Status?.Invoke(status);
            try
            {
                publish();
            }
            catch (Exception ex)
            {
                ErrorsOccurred = true;
                Errors += status + ": " + ex.Message + "\r\n";
                DetailedErrors += status + "\r\n" + ex + "\r\n";
            }
        }

        /// <summary>
        /// A caller that reaches this class through COM hands the sheets over one at a time.
        /// </summary>
        public void AddToCOMWorksheetList(object ExcelWorksheet)
        {
            _COMWorksheets.Add(ExcelWorksheet);
        }

        /// <summary>
        /// The caller owns Excel here, so the publishers are told to leave its objects alone.
        /// </summary>
        public void PublishCOMWorksheetList()
        {
            AppDomain.CurrentDomain.SetData("IsCOMPublish", true);
            try
            {
                Publish(_COMWorksheets);
            }
            finally
            {
                AppDomain.CurrentDomain.SetData("IsCOMPublish", false);
            }
        }
    }
}

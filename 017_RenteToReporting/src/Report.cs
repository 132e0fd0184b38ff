using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Text;
using System.Drawing.Printing;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;
using CrystalDecisions.Windows.Forms;
using CrystalDecisions.ReportAppServer.Controllers;
using CrystalDecisions.ReportAppServer.ClientDoc;
using CrystalDecisions.ReportAppServer.DataDefModel;
using CrystalDecisions.ReportAppServer.ReportDefModel;
using CrystalDecisions.ReportAppServer.CommonObjectModel;
using System.Windows.Forms;
using System.Threading;
using System.Diagnostics;
using System.IO;
using System.Reflection;



namespace RenteTo.Reporting
{
    /// <summary>
    /// Summary description for CrystalReport
    /// </summary>
    [Guid("DDBF5241-2938-4439-98EF-0CD865695018"), ComVisible(true)]
    public class Report : IDisposable
    {

        #region Externals
        [DllImport("user32.dll")]
        private static extern IntPtr GetWindow(IntPtr hWnd, int uCmd);

        [DllImport("user32.dll", CharSet=CharSet.Auto)]
        private static extern IntPtr FindWindowEx(IntPtr hwndParent, IntPtr hwndChildAfter, string lpszClass, string lpszWindow);

        [DllImport("user32.dll", CharSet=CharSet.Auto)]
        private static extern bool SetWindowText(IntPtr hWnd, string lpString);

        // This wrapper of pinvoke is here to keep the pinvoke dll from being evaluated,
        // and restored when this assembly is used from VBScript.
        [DllImport("kernel32.dll", EntryPoint = "SetErrorMode")]
        static extern uint SetErrorModeWin32(uint uMode);

        static uint SetErrorMode(uint uMode) => Win32.OnWindows ? SetErrorModeWin32(uMode) : 0;
        #endregion Externals

        #region Members
        // The crystal report will generally vanish unless it is a member of the class.
        private ReportDocument _crystalReport = new ReportDocument();

        // Variables we will manage, since we cannot ask crystal report for them.
        private string _printerName;
        private System.Drawing.Printing.PrinterSettings _printerSettings = new System.Drawing.Printing.PrinterSettings();
        private int _paperSize;

        private Exception _performActionException;

        private static string _traceFilename;

        // Interface member variables.
        private int _suppressUI;
        private string _viewerTitle;
        private int _viewerPrinted;
        private int _viewerZoom = 100;
        private bool _viewerPositionIsSet;
        private int _viewerLeft;
        private int _viewerTop;
        private int _viewerWidth;
        private int _viewerHeight;

        /// <member>string StatusTitle</member>
        private string _statusBoxTitle = "Business Suite";
        /// <member>StatusBox StatusBox</member>
        private StatusBox _statusBox;
        /// <member>int _enableCancel</member>
        private int _enableCancel;
        /// <member>string[] _conversionWarnings</member>
        private string[] _conversionWarnings;

        private RSAProvider _rsa;

        #endregion Members

        /// <summary>
        /// Default (and only) constuctor of the Report class.
        /// </summary>
        public Report()
        {
            // Before crystal report does anything, we have to make sure no dialog boxes
            // can be created, or they will lock up the client.
            //          0x0001 - SEM_FAILCRITICALERRORS
            //          0x0002 - SEM_NOGPFAULTERRORBOX
            //          0x0004 - SEM_NOALIGNMENTFAULTEXCEPT
            //          0x8000 - SEM_NOOPENFILEERRORBOX
            SetErrorMode(7);

            // Loading a file forces crystal reports to do a lot of initialization now, rather than
            // when the client is running.  This apparently fails if called from a web page.
            try
            {
                // The following psuedo-source-filename is created to make the next Load fail.
                String psuedoReportFilename = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
                // This Load failure will cause the initialization of the properties of the report.
                _crystalReport.Load(psuedoReportFilename);
            }
            catch
            {
                // This will fail, because all filenames are unique.  This is the 
                // failure that is expected.
            }

            // Turn off dialog boxes in non-user mode (this is default). 
            // This applies to the component created in the designer, but not instances of the component.
            _suppressUI = Environment.UserInteractive ? 0 : 1;
        }

        internal ISCDReportClientDocument ReportClientDocument
        {
            get
            {
                return _crystalReport.ReportClientDocument;
            }
        }

        private RSAProvider RSA
        {
            get
            {
                // The provider is created on first use, and that instance is kept. Its public key
                // therefore stays the same for the life of this object.
                if (_rsa == null)
                {
                    _rsa = new RSAProvider();
                }
                return _rsa;
            }
        }

        #region Report Properties

        /// <member>int FeatureVersion</member>
        public int FeatureVersion
        {
            get
            {
                return 1;
            }
        }

        /// <member>int ReportKind</member>
        public int ReportKind
        {
            get
            {
                Trace(this);
                // The +1 turns the zero-based enumeration value into a one-based number for
                // callers.
                return (int) ReportClientDocument.ReportDefController.ReportDefinition.ReportKind + 1;
            }
        }

        /// <member>string ReportTitle</member>
        public string ReportTitle
        {
            set
            {
                Trace(this, value);
                _crystalReport.SummaryInfo.ReportTitle = value;
            }
            get
            {
                Trace(this);
                return _crystalReport.SummaryInfo.ReportTitle;
            }
        }
        /// <member>string ReportAuthor </member>
        public string ReportAuthor
        {
            set
            {
                Trace(this, value);
                _crystalReport.SummaryInfo.ReportAuthor = value;
            }
            get
            {
                Trace(this);
                return _crystalReport.SummaryInfo.ReportAuthor;
            }
        }

        /// <member>string ReportSubject </member>
        public string ReportSubject
        {
            set
            {
                Trace(this, value);
                _crystalReport.SummaryInfo.ReportSubject = value;
            }
            get
            {
                Trace(this);
                return _crystalReport.SummaryInfo.ReportSubject;
            }
        }

        /// <member>string ReportComments</member>
        public string ReportComments
        {
            set
            {
                Trace(this, value);
                _crystalReport.SummaryInfo.ReportComments = value;
            }
            get
            {
                Trace(this);
                return _crystalReport.SummaryInfo.ReportComments;
            }
        }

        /// <member>string KeywordsInReport</member>
        public string KeywordsInReport
        {
            set
            {
                Trace(this, value);
                _crystalReport.SummaryInfo.KeywordsInReport = value;
            }
            get
            {
                Trace(this);
                return _crystalReport.SummaryInfo.KeywordsInReport;
            }
        }

        /// <member>int GroupCount </member>
        public int GroupCount
        {
            get
            {
                Trace(this);
                return _crystalReport.DataDefinition.Groups.Count;
            }
        }

        /// <member>string RecordSelectionFormula</member>
        public string RecordSelectionFormula
        {
            set
            {
                Trace(this, value);
                _crystalReport.DataDefinition.RecordSelectionFormula = value;
            }
            get
            {
                Trace(this);
                return _crystalReport.DataDefinition.RecordSelectionFormula;
            }
        }

        /// <member>string GroupSelectionFormula </member>
        public string GroupSelectionFormula
        {
            set
            {
                Trace(this, value);
                _crystalReport.DataDefinition.GroupSelectionFormula = value;
            }
            get
            {
                Trace(this);
                return _crystalReport.DataDefinition.GroupSelectionFormula;
            }
        }

        /// <member>string SavedDataSelectionFormula</member>
        public string SavedDataSelectionFormula
        {
            set
            {
                Trace(this, value);
                _crystalReport.DataDefinition.SavedDataSelectionFormula = value;
            }
            get
            {
                Trace(this);
                return _crystalReport.DataDefinition.SavedDataSelectionFormula;
            }
        }

        /// <member>string PrinterName</member>
        public string PrinterName
        {
            set
            {
                Trace(this, value);
                _crystalReport.PrintOptions.PrinterName = value;
                _printerName = value;
            }
            get
            {
                Trace(this);
                // A name chosen through PrinterName or PrinterSetup takes precedence over the
                // report's own printer name.
                if (_printerName != null)
                {
                    return _printerName;
                }
                return _crystalReport.PrintOptions.PrinterName;
            }
        }

        /// <member>int PaperOrientation</member>
        public int PaperOrientation
        {
            set
            {
                Trace(this, value);
                _crystalReport.PrintOptions.PaperOrientation = (PaperOrientation) value;
            }
            get
            {
                Trace(this);
                return (int) _crystalReport.PrintOptions.PaperOrientation;
            }
        }

        /// <member>int PaperSize </member>
        public int PaperSize
        {
            set
            {
                Trace(this, value);
                // Paper size is only stored here. It reaches the printer through
                // CopyToPrinterSettings.
                _paperSize = value;
            }
            get
            {
                Trace(this);
                return _paperSize;
            }
        }

        /// <member>int PaperSource</member>
        public int PaperSource
        {
            set
            {
                Trace(this, value);
                PaperSource paperSource = new PaperSource();
                paperSource.RawKind = value;
                _crystalReport.PrintOptions.CustomPaperSource = paperSource;
            }
            get
            {
                Trace(this);
                // A custom paper source, when one is set, takes precedence over the report's
                // standard PaperSource.
                if (_crystalReport.PrintOptions.CustomPaperSource != null)
                {
                    return (int) _crystalReport.PrintOptions.CustomPaperSource.RawKind;
                }
                else
                {
                    return (int) _crystalReport.PrintOptions.PaperSource;
                }
            }
        }

        /// <member>int PrinterDuplex </member>
        public int PrinterDuplex
        {
            set
            {
                Trace(this, value);
                _crystalReport.PrintOptions.PrinterDuplex = (PrinterDuplex) value;
            }
            get
            {
                Trace(this);
                return (int) _crystalReport.PrintOptions.PrinterDuplex;
            }
        }

        /// <member> int NumberOfPages</member>
        public int NumberOfPages // Read-Only
        {
            get
            {
                Trace(this);
                return _crystalReport.ReportRequestStatus.NumberOfPages;
            }
        }

        /* Because the viewer form has to be created before the report is loaded,
         * these must be saved.  
         */
        /// <member>string ViewerTitle</member>
        public string ViewerTitle
        {
            set
            {
                Trace(this, value);
                _viewerTitle = value;
            }
            get
            {
                Trace(this);
                return _viewerTitle;
            }
        }
        /// <member>int ViewerPrinted</member>
        public int ViewerPrinted
        {
            set
            {
                Trace(this, value);
                _viewerPrinted = value;
            }
            get
            {
                Trace(this);
                return _viewerPrinted;
            }
        }
        /// <member>int ViewerZoom </member>
        public int ViewerZoom
        {
            set
            {
                Trace(this, value);
                _viewerZoom = value;
            }
            get
            {
                Trace(this);
                return _viewerZoom;
            }
        }
        /// <member>int SuppressUI</member>
        public int SuppressUI
        {
            set
            {
                Trace(this, value);
                if (value == 0)
                {
                    // They are trying to turn it off.  We will only allow that if we are running
                    // in user-interactive mode.
                    if (!Environment.UserInteractive)
                    {
                        // Dialogs may be re-enabled only in an interactive session. This keeps a
                        // service process from showing UI that no one can answer.
                        throw new InvalidOperationException("SuppressUI cannot be disabled while the application is not running in UserInteractive mode.");
                    }
                }
                _suppressUI = value;
            }
            get
            {
                Trace(this);
                return _suppressUI;
            }
        }
        /// <member>string[] ConversionWarnings</member>
        public string[] ConversionWarnings
        {
            get
            {
                Trace(this);
                return _conversionWarnings;
            }
        }
        /// <member>int EnableCancel</member>
        public int EnableCancel
        {
            set
            {
                Trace(this, value);
                _enableCancel = value;
            }
            get
            {
                Trace(this);
                return _enableCancel;
            }
        }
        /// <member>string StatusBoxTitle</member>
        public string StatusBoxTitle
        {
            set
            {
                Trace(this, value);
                _statusBoxTitle = value;
            }
            get
            {
                Trace(this);
                return _statusBoxTitle;
            }
        }
        #endregion

        /// <member>CopyFromPrinterSettings</member>
        private void CopyFromPrinterSettings()
        {
            // _paperSize is updated even if CopyFrom fails below.
            _paperSize = _printerSettings.DefaultPageSettings.PaperSize.RawKind;
            try
            {
                _crystalReport.PrintOptions.CopyFrom(_printerSettings, _printerSettings.DefaultPageSettings);
            }
            catch (Exception)
            {
                // Invalid printer name will cause the above method to fail.
            }
        }

        /// <member>CopyToPrinterSettings</member>
        private void CopyToPrinterSettings()
        {
            // The explicit printer name and paper size are applied after CopyTo so that they
            // override what the report's options supply.
            _crystalReport.PrintOptions.CopyTo(_printerSettings, _printerSettings.DefaultPageSettings);
            if (_printerName != null)
            {
                _printerSettings.PrinterName = _printerName;
            }
            // Paper sizes are matched by RawKind. If no size matches, the default page keeps
            // whatever paper size CopyTo gave it.
            foreach (PaperSize paperSize in _printerSettings.PaperSizes)
            {
                if (paperSize.RawKind == _paperSize)
                {
                    _printerSettings.DefaultPageSettings.PaperSize = paperSize;
                    break;
                }
            }
        }

        /// <member>int PerformActionWithStatusBox</member>
        internal int PerformActionWithStatusBox(string message, System.Action action)
        {
            // Before we do any action, we have to make sure no dialog boxes
            // can be created, or they will lock up the client.
            //          0x0001 - SEM_FAILCRITICALERRORS
            //          0x0002 - SEM_NOGPFAULTERRORBOX
            //          0x0004 - SEM_NOALIGNMENTFAULTEXCEPT
            //          0x8000 - SEM_NOOPENFILEERRORBOX
            SetErrorMode(7);

            // Clear all variables.
            _performActionException = null;

            // With the UI suppressed, the action runs directly on the calling thread. Any
            // exception then propagates straight to the caller, and the check below finds nothing
            // stored.
            if (SuppressUI != 0)
            {
                action();
            }
            else
            {
                if (_statusBox == null)
                {
                    _statusBox = new StatusBox();
                }
                _statusBox.Text = StatusBoxTitle;
                _statusBox.StatusText = message;
                _statusBox.ActionThread = null;
                _statusBox.ThreadCanceled = false;

                // The work runs on a separate thread while ShowDialog pumps messages on the
                // calling thread. This keeps the status window responsive while the work is in
                // progress.
                Thread statusThread = new Thread(new ParameterizedThreadStart(PerformActionWithStatusBoxThreadProc));
                if (EnableCancel != 0)
                {
                    // The status box is given the worker thread only when cancelling is enabled.
                    // Otherwise ActionThread stays null after the reset above.
                    _statusBox.ActionThread = statusThread;
                }
                statusThread.Start(action);
                // This blocks until the worker's finally block closes the dialog.
                _statusBox.ShowDialog();

                // A cancelled run reports 0 and does not rethrow anything, even if an exception
                // was stored.
                if (_statusBox.ThreadCanceled)
                {
                    return 0;
                }
            }

            // Exceptions caught on the worker thread are rethrown here on the caller's thread, so
            // COM callers see them.
            if (_performActionException != null)
            {
                throw _performActionException;
            }

            // -1 means success and 0 means cancelled. These match the COM/VB convention for True
            // and False.
            return -1;
        }

        /// <member>PerformActionWithStatusBoxThreadProc</member>
        private void PerformActionWithStatusBoxThreadProc(object target)
        {
            try
            {
                ((System.Action)target)();
            }
            catch (ThreadAbortException ae)
            {
                // An abort caused by a user cancel is expected, so it is not recorded as a
                // failure.
                if (!_statusBox.ThreadCanceled)
                {
                    _performActionException = ae;
                }
            }
            catch (Exception e)
            {
                _performActionException = e;
            }
            finally
            {
                if (SuppressUI == 0)
                {
                    // The close is marshalled through Invoke because the dialog belongs to the
                    // thread that is blocked in ShowDialog.
                    _statusBox.Invoke((System.Action) ( () =>
                    {
                        _statusBox.CloseStatus();
                    }));
                }
            }
        }

        // load -------------------------------------------------------------
        // Loads a file into an existing report.
        /// <member>Load(string filename)</member>
        public void Load(string filename)
        {
            Trace(this, filename);
            // Closing resets the stored printer name and settings, so nothing from the previous
            // report carries over into the new one.
            Close();

            // Before crystal report does anything, we have to make sure no dialog boxes
            // can be created, or they will lock up the client.
            //          0x0001 - SEM_FAILCRITICALERRORS
            //          0x0002 - SEM_NOGPFAULTERRORBOX
            //          0x0004 - SEM_NOALIGNMENTFAULTEXCEPT
            //          0x8000 - SEM_NOOPENFILEERRORBOX
            SetErrorMode(7);

            // The report is opened from a temporary copy, and the paper size is taken from it
            // again.
            _crystalReport.Load(filename, OpenReportMethod.OpenReportByTempCopy);
            _paperSize = (int) _crystalReport.PrintOptions.PaperSize;
        }

        // saveas -----------------------------------------------------------
        // Saves an active report to a new name.
        /// <member>SaveAs(string filename)</member>
        public void SaveAs(string filename)
        {
            Trace(this, filename);
            _crystalReport.SaveAs(filename);
        }

        // close ------------------------------------------------------------
        // Closes an active report.
        /// <member>Close</member>
        public void Close()
        {
            Trace(this);
            _crystalReport.Close();
            _printerName = null;
            _printerSettings = new System.Drawing.Printing.PrinterSettings();
        }

        // Refresh ----------------------------------------------------------
        // Required to flush any reports cached by Crystal Reports.
        /// <member>Refresh</member> 
        public void Refresh()
        {
            Trace(this);
            ReportClientDocument.RowsetController.Refresh();
            foreach (string reportName in ReportClientDocument.SubreportController.GetSubreportNames())
            {
                ReportClientDocument.SubreportController.GetSubreport(reportName).RowsetController.Refresh();
            }
        }

        // HTA --------------------------------------------------------------
        // Converts a array of hexadecimal byte representations to a string.
        /// <member>string HTA(byte[] bytes)</member> 
        private static string HTA(byte[] bytes)
        {
            // Each byte becomes two uppercase hex digits, so {0x0A, 0xFF} becomes "0AFF". ATH
            // reverses this.
            StringBuilder sb = new StringBuilder(bytes.Length * 2);
            foreach (byte b in bytes)
            {
                sb.Append(b.ToString("X2"));
            }
            return sb.ToString();
        }
        // ATH --------------------------------------------------------------
        // Converts a string to an array of hexadecimal bytes.
        /// <member>byte[] ATH(string s)</member> 
        private static byte[] ATH(string s)
        {
            // Every two hex characters make one byte, so "0A1B" becomes {0x0A, 0x1B}. An odd
            // trailing character is ignored, and any non-hex pair makes Convert.ToByte throw a
            // FormatException.
            byte[] bytes = new byte[s.Length / 2];
            for (int i = 0; i < bytes.Length; ++i)
            {
                bytes[i] = Convert.ToByte(s.Substring(i * 2, 2), 16);
            }
            return bytes;
        }
        // GetPublicKey -----------------------------------------------------
        // Returns the RSA public key for use by outsiders to encrypt.
        /// <member>string GetPublicKey</member>
        public string GetPublicKey()
        {
            // The key is handed out as hex text so that COM and script callers can pass it around
            // as a plain string.
            return HTA(RSA.GetPublicKey());
        }
        // Decrypt ----------------------------------------------------------
        // Decrypts a connection string that contains encryption tokens.
        /// <member>string Decrrypt(string connectionString)</member>
        private string Decrypt(string connectionString)
        {
            // The host application uses Windows 1252, so connectionStrings
            // will be read into memory using that encoding.
            Encoding enc = Encoding.GetEncoding(1252);
            int idx;
            // Each token starts with "\nenc:" and ends at the next "\n". Both newlines are removed
            // together with the token. For example, "A\nenc:0A1B\nB" becomes "A" + decrypted text
            // + "B". A token with no closing newline ends the loop and is left in the string as it
            // is.
            while ((idx = connectionString.IndexOf("\nenc:")) != -1)
            {
                int newlineIdx = connectionString.IndexOf("\n", idx + 1);
                if (newlineIdx == -1)
                {
                    break;
                }
                // The 5 skipped characters are the length of "\nenc:". What is left between the
                // markers is hex text that ATH turns back into the cipher bytes.
                string encString = connectionString.Substring(idx+5, newlineIdx - idx - 5);
                byte[] buf = ATH(encString);
                byte[] clearBuf = RSA.DecryptData(buf);
                // The decrypted bytes are read as code page 1252, to match the encoding the host
                // application uses.
                string clearString = enc.GetString(clearBuf);
                connectionString = connectionString.Substring(0, idx) + clearString + connectionString.Substring(newlineIdx + 1);
            }
            return connectionString;
        }
        // SetConnection ----------------------------------------------------
        // Sets the database connection of the report.
        /// <member>SetConnection</member> 
        public void SetConnection(string connectionString)
        {
            Trace(this, "[Not reported for security reasons.]");
            Refresh();
            connectionString = Decrypt(connectionString);
            ReportConnector connector = new ReportConnector(connectionString);
            connector.SetReportConnection(ReportClientDocument);
        }
        // VerifyDatabase ---------------------------------------------------
        // Can be called after SetConnection to validate the database object
        // names and to map to valid tables.
        /// <member>VerifyDatabase</member> 
        public void VerifyDatabase()
        {
            Trace(this);
            ReportClientDocument.VerifyDatabase();
        }
        // SetViewerPosition ------------------------------------------------
        // Sets the size of the report viewer.
        /// <member>SetViewerPosition</member> 
        public void SetViewerPosition(int left, int top, int width, int height)
        {
            Trace(this);
            _viewerLeft = left;
            _viewerTop = top;
            _viewerWidth = width;
            _viewerHeight = height;
            _viewerPositionIsSet = true;
        }
        // Preview ----------------------------------------------------------
        // Pops up a viewer interface to allow the report to be viewed.
        /// <member>Preview</member>
        public void Preview()
        {
            Trace(this);
            // The printed flag is reset first, so a call that throws leaves it at 0.
            _viewerPrinted = 0;

            // Preview needs a modal window, so it is refused while the UI is suppressed.
            if (SuppressUI != 0)
            {
                throw new InvalidOperationException("Preview cannot be called while SuppressUI is set.");
            }
            using (ReportViewerForm viewerForm = new ReportViewerForm())
            {
                if (_viewerTitle != null)
                {
                    viewerForm.Text = _viewerTitle;
                }
                if (_viewerPositionIsSet)
                {
                    viewerForm.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
                    viewerForm.Left = _viewerLeft;
                    viewerForm.Top = _viewerTop;
                    viewerForm.Width = _viewerWidth;
                    viewerForm.Height = _viewerHeight;
                }

                SetErrorMode(7);
                viewerForm.ReportViewerControl.ReportSource = ReportClientDocument.ReportSource;

                viewerForm.ReportViewerControl.Zoom(_viewerZoom);
                viewerForm.ViewerZoom = _viewerZoom;
                viewerForm.ReportViewerControl.ShowLogo = false;

                viewerForm.Report = this;

                // This pushes the report's print options into _printerSettings and then copies
                // them back. The round trip puts the stored printer name and paper size into the
                // report before the viewer shows it.
                CopyToPrinterSettings();
                CopyFromPrinterSettings();

                viewerForm.ShowDialog();
                // The zoom and printed flag are read back from the form so callers can query them
                // after the viewer has closed.
                _viewerZoom = viewerForm.ViewerZoom;
                _viewerPrinted = viewerForm.ViewerPrinted ? 1 : 0;
            }
        }
        // GetFormulaFieldNames ---------------------------------------------
        // Returns a string that contains a delimited set of field names.
        // Use this is you do not need to know the name of every field to 
        // acquire contents of the field.
        /// <member>GetFormulaNames</member>
        public string GetFormulaFieldNames(string separator)
        {
            Trace(this, separator);
            StringBuilder sb = new StringBuilder();
            foreach (FormulaField field in ReportClientDocument.DataDefController.DataDefinition.FormulaFields)
            {
                // Every name is followed by the separator, including the last one, so "," gives
                // "A,B,".
                sb.Append(field.Name);
                sb.Append(separator);
            }

            return sb.ToString();
        }
        // GetFormulaText ---------------------------------------------------
        // Returns the text string of the requested formula field.
        /// <member>GetFormulaText</member>
        public string GetFormulaText(string formulaFieldName)
        {
            Trace(this, formulaFieldName);
            FormulaField formulaField = (FormulaField)ReportClientDocument.DataDefController.DataDefinition.FormulaFields.FindField(formulaFieldName, CrFieldDisplayNameTypeEnum.crFieldDisplayNameName);
            // An unknown name and a formula with null text both return an empty string.
            if (formulaField == null)
            {
                return String.Empty;
            }
            return formulaField.Text ?? String.Empty;
        }
        // SetFormulaText ---------------------------------------------------
        // Sets the text string of the requested formula field.
        /// <member>SetFormulaText</member>
        public void SetFormulaText(string formulaFieldName, string formulaText, int formulaSyntax)
        {
            Trace(this, formulaFieldName, formulaText, formulaSyntax);
            FormulaField currentFormulaField = (FormulaField)ReportClientDocument.DataDefController.DataDefinition.FormulaFields.FindField(formulaFieldName, CrFieldDisplayNameTypeEnum.crFieldDisplayNameName);
            // An unknown formula name is ignored without raising an error.
            if (currentFormulaField == null)
            {
                return;
            }
            FormulaField modifiedFormulaField = new FormulaFieldClass();
            modifiedFormulaField.Name = formulaFieldName;
            modifiedFormulaField.Text = formulaText;
            modifiedFormulaField.Syntax = (CrFormulaSyntaxEnum)formulaSyntax;
            ReportClientDocument.DataDefController.FormulaFieldController.Modify(currentFormulaField, modifiedFormulaField);
        }
        // CheckFormula -----------------------------------------------------
        // Validates the contents of the requested formula field.
        /// <member>CheckFormula</member>
        public string CheckFormula(string formulaFieldName)
        {
            Trace(this, formulaFieldName);
            FormulaField formulaField = (FormulaField)ReportClientDocument.DataDefController.DataDefinition.FormulaFields.FindField(formulaFieldName, CrFieldDisplayNameTypeEnum.crFieldDisplayNameName);
            return ReportClientDocument.DataDefController.FormulaFieldController.Check(formulaField);
        }
        // RenamePrintButton ------------------------------------------------
        // Used by the printer setup move renames the print button text.
        /// <member>RenamePrintButton</member>
        private void RenamePrintButton(object hParentWindow)
        {
            try 
            {
                // This polls every 10 ms for up to 3000 tries, which is about 30 seconds in total.
                // It keeps going until the print dialog owned by the hidden form exists and its
                // button can be found.
                for (int i=0; i < 3000; ++i)
                {
                    Thread.Sleep(10);
                    IntPtr hShell = GetWindow((IntPtr) hParentWindow, 6); // GW_OWNER

                    if (hShell != IntPtr.Zero)
                    {
                        IntPtr hPrintButton = FindWindowEx(hShell, IntPtr.Zero, "Button", "&Print");
                        if (hPrintButton != IntPtr.Zero)
                        {
                            // The dialog is only used to choose settings and never prints, so its
                            // "&Print" button is relabelled "&OK".
                            SetWindowText(hPrintButton, "&OK");
                            return;
                        }
                    }
                } 
            } 
            catch
            {
                // A failure here is not disastrous.  Just ignore it.
            }
        }
        // PrinterSetup -----------------------------------------------------
        // Gives the user a mechanism to change the print mode settings.
        /// <member>PrinterSetup</member>
        public void PrinterSetup()
        {
            Trace(this);
            if (SuppressUI != 0)
            {
                throw new InvalidOperationException("PrinterSetup cannot be called while SuppressUI is set.");
            }

            using (PrintDialog printDialog = new PrintDialog()) 
            {
                printDialog.UseEXDialog = true;
                CopyToPrinterSettings();
                printDialog.PrinterSettings = _printerSettings;
                using (Form form = new Form())
                {
                    Thread t = new Thread(new ParameterizedThreadStart(RenamePrintButton));
                    // The form's handle is created here on the UI thread before the polling thread
                    // is given it.
                    t.Start(form.Handle);

                    if (printDialog.ShowDialog(form) == DialogResult.OK)
                    {
                        // The printer settings are kept only when the user confirms the dialog.
                        // Cancelling leaves the earlier settings untouched.
                        _printerSettings = printDialog.PrinterSettings;
                        _printerName = _printerSettings.PrinterName;
                        CopyFromPrinterSettings();
                    }
                    // The polling thread is stopped and joined before the form is disposed, so it
                    // never polls a destroyed window.
                    t.Abort();
                    t.Join();
                }
            }
        }
        // IsPayrollReport --------------------------------------------------
        // Returns true if the report uses a payroll table.
        /// <member>IsPayrollReport</member>
        public bool IsPayrollReport()
        {
            for (int i = 0; i < ReportClientDocument.DatabaseController.Database.Tables.Count; ++i)
            {
                // This is an ordinal, case-sensitive prefix test on the table name.
                if (ReportClientDocument.DatabaseController.Database.Tables[i].Name.StartsWith("PR"))
                {
                    return true;
                }
            }
            return false;
        }
        // GetDatabaseTableNames --------------------------------------------
        // Gets a string of all tables in the report.
        /// <member>GetDatabaseTableNames</member>
        public string GetDatabaseTableNames()
        {
            StringBuilder sb = new StringBuilder();

            for (int i = 0; i < ReportClientDocument.DatabaseController.Database.Tables.Count; ++i)
            {
                // Every name ends with a comma, including the last one. A report with no tables
                // gives an empty string.
                sb.Append(ReportClientDocument.DatabaseController.Database.Tables[i].Name + ",");
            }
            return sb.ToString();
        }
        // HasParameters ----------------------------------------------------
        // Tests to see if the report which requires input.
        /// <member>HasParameters</member>
        private bool HasParameters()
        {
            if (ReportClientDocument.DataDefController.DataDefinition.ParameterFields.Count > 0)
            {
                return true;
            }

            foreach (string reportName in ReportClientDocument.SubreportController.GetSubreportNames())
            {
                if (ReportClientDocument.SubreportController.GetSubreport(reportName).DataDefController.DataDefinition.ParameterFields.Count > 0)
                {
                    return true;
                }
            }
            return false;
        }
        // ParametersDialogCancelled ----------------------------------------
        // Reports whether the parameters dialog was cancelled.
        /// <member>ParametersDialogCancelled</member>
        private bool ParametersDialogCancelled()
        {
            return false;
        }
        // GetParameters ----------------------------------------------------
        // Tests to see if the report which requires input.
        /// <member>GetParameters</member>
        internal bool GetParameters()
        {
            if (SuppressUI != 0)
            {
                // With the UI suppressed, no parameter prompt is shown and the action goes ahead.
                return true;
            }

            CopyToPrinterSettings();
            
            try
            {
                if (!HasParameters())
                {
                    return true;
                }
                using (CrystalReportViewer viewer = new CrystalReportViewer())
                {
                    // The parameters are collected through a temporary viewer's refresh, with the
                    // print settings saved before it and restored after it.
                    viewer.ReportSource = ReportClientDocument.ReportSource;
                    viewer.RefreshReport();
                }
                return !ParametersDialogCancelled();
            }
            finally
            {
                CopyFromPrinterSettings();
            }

        }
        // PrintToPrinter ---------------------------------------------------
        // Prints the report to a printer.
        /// <member>PrintToPrinter</member>
        public int PrintToPrinter(Int16 copies, int collate, int fromPage, int toPage, int reformatReportPageSettings)
        {
            Trace(this, copies, collate, fromPage, toPage, reformatReportPageSettings);
            // A result of 0 means nothing was printed.
            if (!GetParameters())
            {
                return 0;
            }

            CopyToPrinterSettings();

            // A value of zero or less keeps the existing copies or page range. Collate, however,
            // is always overwritten.
            if (copies > 0)
            {
                _printerSettings.Copies = copies;
            }
            _printerSettings.Collate = collate != 0;
            if (fromPage > 0)
            {
                _printerSettings.FromPage = fromPage;
            }
            if (toPage > 0)
            {
                _printerSettings.ToPage = toPage;
            }
            // Giving either page bound switches the printer to a page range.
            if (fromPage > 0 || toPage > 0)
            {
                _printerSettings.PrintRange = PrintRange.SomePages;
            }

            return PerformActionWithStatusBox(String.Format("Processing {0}...", ReportClientDocument.DisplayName), delegate()
            {
                _crystalReport.PrintToPrinter(_printerSettings, _printerSettings.DefaultPageSettings, reformatReportPageSettings != 0);
            });
        }
        // ExportUsingDialog ------------------------------------------------
        // Opens a dialog that lets you export the the report to any kind of
        // destination (as permitted by Crystal Reports).  This method will
        // not return until the dialog is dismissed.
        /// <member>ExportUsingDialog</member>
        public int ExportUsingDialog()
        {
            Trace(this);
            if (SuppressUI != 0)
            {
                throw new InvalidOperationException("ExportUsingDialog cannot be called while SuppressUI is set.");
            }

            using (ExportMainForm exportMain = new ExportMainForm())
            {
                exportMain.Report = this;
                // Anything other than OK returns 0. OK returns -1, following the same COM
                // convention.
                if (exportMain.ShowDialog() != DialogResult.OK)
                {
                    return 0;
                }
                return -1;
            }
        }
       // Export -----------------------------------------------------------
       // Exports the report to a disk file.
       /// <member>Export</member>
       public int Export(int exportFormatType, int exportDestinationType, string exportDiskFileName)
       {
           Trace(this, exportFormatType, exportDestinationType, exportDiskFileName);
           if (!GetParameters())
           {
               return 0;
           }

           ExportOptions exportOptions = new ExportOptions();
           exportOptions.ExportFormatType = (ExportFormatType)exportFormatType;
           exportOptions.ExportDestinationType = (ExportDestinationType)exportDestinationType;
           // With an empty file name, no disk destination options are attached.
           if (exportDiskFileName != String.Empty)
           {
               DiskFileDestinationOptions diskFileDestinationOptions = new DiskFileDestinationOptions();
               diskFileDestinationOptions.DiskFileName = exportDiskFileName;
               exportOptions.ExportDestinationOptions = diskFileDestinationOptions;
           }

           return PerformActionWithStatusBox(String.Format("Exporting {0}...", ReportClientDocument.DisplayName), delegate()
           {
               _crystalReport.Export(exportOptions);
           });
       }
        // ApplyPageMargins -------------------------------------------------
        // Specifies the margins to use on all printouts of the report.
        /// <member>ApplyPageMargins</member>
        public void ApplyPageMargins(int leftMargin, int topMargin, int rightMargin, int bottomMargin)
        {
            Trace(this, leftMargin, topMargin, rightMargin, bottomMargin);
            PageMargins pm = _crystalReport.PrintOptions.PageMargins;
            // A negative margin leaves that side unchanged, so -1 can be passed to keep a margin
            // as it is.
            if (leftMargin >= 0)
            {
                pm.leftMargin = leftMargin;
            }
            if (topMargin >= 0)
            {
                pm.topMargin = topMargin;
            }
            if (rightMargin >= 0)
            {
                pm.rightMargin = rightMargin;
            }
            if (bottomMargin >= 0)
            {
                pm.bottomMargin = bottomMargin;
            }
            _crystalReport.PrintOptions.ApplyPageMargins(pm);
        }
        // GetTableDataField ------------------------------------------------
        // Retrieve a report data field object for a specific database field name.
        // The table name can be wild card asterisk to search all tables, which might
        // find multiple fields with the same name in different tables.
        /// <member>GetTableDataField</member>
        public CrystalField GetTableDataField(string tableName, string fieldName)
        {
            Trace(this, tableName, fieldName);

            ISCRField field;
            field = ReportClientDocument.DatabaseController.Database.Tables.FindTableByAlias(tableName).DataFields.
                FindField(fieldName, CrFieldDisplayNameTypeEnum.crFieldDisplayNameName);

            return new CrystalField(ReportClientDocument, field);
        }
        // AddFormula -------------------------------------------------------
        // Adds a formula to a report based on the field name, text contents of the formula, and 
        // syntax style.
        /// <member>AddFormula</member>
        public CrystalFormulaField AddFormula(string formulaName, string formulaText, int formulaSyntax)
        {
            Trace(this, formulaName, formulaText, formulaSyntax);

            int formulaIndex = ReportClientDocument.DataDefController.FormulaFieldController.AddByName(formulaName, formulaText, (CrFormulaSyntaxEnum)formulaSyntax);
            // AddByName returns the position of the new formula, which is used to fetch it.
            return new CrystalFormulaField(ReportClientDocument, (ISCRFormulaField)ReportClientDocument.DataDefController.DataDefinition.FormulaFields[formulaIndex]);
        }
        // GetFormula -------------------------------------------------------
        // Returns a reference to a formula within a report.
        /// <member>GetFormula</member>
        public CrystalFormulaField GetFormula(string formulaName)
        {
            Trace(this, formulaName);
            return new CrystalFormulaField(ReportClientDocument, (ISCRFormulaField)ReportClientDocument.DataDefController.DataDefinition.FormulaFields.FindField(formulaName, CrFieldDisplayNameTypeEnum.crFieldDisplayNameName));
        }
        // AddGroup ------------------------------------
        // Adds a grouping to the report based on the same basis as the underlying index.
        /// <member>AddGroup</member>
        public int AddGroup(int indexToAdd, string fieldName, int dateCondition)
        {
            Trace(this, indexToAdd, fieldName, dateCondition);
            Group group = new GroupClass();
            // Only the first table in the database is searched for the field.
            group.ConditionField = ReportClientDocument.DatabaseController.Database.Tables[0].DataFields.FindField(fieldName, CrFieldDisplayNameTypeEnum.crFieldDisplayNameName);
            return ReportClientDocument.DataDefController.GroupController.Add(indexToAdd, group);
        }
        // AddSort ----------------------------------
        // Adds info to the report to support sorting based on the same basis as the underlying index.
        /// <member>AddSort</member>
        public int AddSort(string tableName, string fieldName, int sortDirection)
        {
            Trace(this, tableName, fieldName, sortDirection);
            ISCRField sortField = ReportClientDocument.DatabaseController.Database.Tables.FindTableByAlias(tableName).DataFields.FindField(
                fieldName, CrFieldDisplayNameTypeEnum.crFieldDisplayNameName);

            ISCRSort sort = new SortClass();
            sort.SortField = sortField;
            sort.Direction = (CrSortDirectionEnum)sortDirection;
            // Index -1 adds the sort after all existing sorts.
            return ReportClientDocument.DataDefController.SortController.Add(-1, sort);
            
        }

        // AddTable -----------------------------------------
        // Adds another file connection to the report.
        /// <member>AddTable</member>
        public void AddTable(string tableName, string connectionString)
        {
            Trace(this, tableName, "[Not reported for security reasons.]");
            connectionString = Decrypt(connectionString);
            ReportConnector connector = new ReportConnector(connectionString);
            connector.AddTable(ReportClientDocument, tableName);
        }
        /// <member>TableExists</member>
        public int TableExists(string tableName)
        {
            // Returns -1 when the alias is found and 0 when it is not.
            return ReportClientDocument.DatabaseController.Database.Tables.FindByAlias(tableName) < 0 ? 0 : -1;
        }

        // GetSectionByName -------------------------------------------------
        // Gets a reference to a report section specified by the section
        // name.
        /// <member>GetSectionByName</member>
        public CrystalSection GetSectionByName(string sectionName)
        {
            Trace(this, sectionName);
            Section section = CrystalSection.InternalGetSection(ReportClientDocument, sectionName);
            return new CrystalSection(ReportClientDocument, section);
        }

        // GetArea ----------------------------------------------------------
        // Gets an area with the indicated name.
        /// <member>GetArea</member>
        public CrystalArea GetArea(string areaName)
        {
            Trace(this, areaName);
            return new CrystalArea(ReportClientDocument, areaName);
        }

        // GetAreaSectionByName ---------------------------------------------
        // Gets a report section object for the indicated section name where
        // the section is contained within the indicated area.
        /// <member>GetAreaSectionByName</member>
        public CrystalSection GetAreaSectionByName(string areaName, string sectionName)
        {
            Trace(this, areaName, sectionName);
            return new CrystalSection(ReportClientDocument, CrystalArea.InternalGetArea(ReportClientDocument, areaName).Sections[sectionName]);
        }
        
        // GetAreaSectionByIndex --------------------------------------------
        // Gets a section with the indicated index (1-n) within the given area name.
        /// <member>GetAreaSectionByIndex</member>
        public CrystalSection GetAreaSectionByIndex(string areaName, int sectionIndex)
        {
            Trace(this, areaName, sectionIndex);
            // The section index is one-based, so 1 selects Sections[0].
            return new CrystalSection(ReportClientDocument, CrystalArea.InternalGetArea(ReportClientDocument, areaName).Sections[sectionIndex - 1]);
        }

        // AddSection -------------------------------------------------------
        // Adds a new report section to the report within the given
        // report area.
        /// <member>AddSection</member>
        public CrystalSection AddSection(string areaName, string newSectionName)
        {
            Trace(this, areaName, newSectionName);
            CrAreaSectionKindEnum kind;
            int sectionIndex;
            ISCRArea area = CrystalArea.InternalGetAreaAndSectionIndex(ReportClientDocument, areaName, out kind, out sectionIndex);
            Section newSection = new SectionClass();
            newSection.Name = newSectionName;
            newSection.Kind = kind;
            // Index -1 adds the section at the end of the area. The new section is then fetched by
            // name to wrap it.
            ReportClientDocument.ReportDefController.ReportSectionController.Add(newSection, area, -1);
            return new CrystalSection(ReportClientDocument, CrystalArea.InternalGetArea(ReportClientDocument, areaName).Sections[newSectionName]);
        }

        // RemoveSection ----------------------------------------------------
        // Removes a section from a report
        /// <member>RemoveSection</member>
        public void RemoveSection(string sectionName)
        {
            Trace(this, sectionName);
            Section section = CrystalSection.InternalGetSection(ReportClientDocument, sectionName);
            ReportClientDocument.ReportDefController.ReportSectionController.Remove(section);
        }
        // ConvertReports ---------------------------------------------------
        // Converts a single report to the target version.
        /// <member>ConvertReport</member>
        public void ConvertReport(string connectionString, string conversionFile)
        {
            Trace(this, "[Not reported for security reasons.]", conversionFile);

            try
            {
                // The warnings are cleared first, so a failed conversion leaves null rather than
                // the warnings from an earlier run.
                _conversionWarnings = null;
                connectionString = Decrypt(connectionString);
                ReportConnector connector = new ReportConnector(connectionString);
                _conversionWarnings = connector.ConvertReport(ReportClientDocument, conversionFile);
            }
            catch
            {
                try
                {
                    // The report is closed when a conversion fails, and any error from the close
                    // is swallowed. The bare throw then rethrows the original exception with its
                    // stack trace intact.
                    _crystalReport.Close();
                }
                catch
                {
                }
                throw;
            }
        }

        // ConvertReportsFromVersion ----------------------------------------
        // We used to convert all reports, but now convert them one by one at tie
        // of install. This function is called by the Reporting Engine install
        // program to convert a directory of reports to a new version.
        /// <member>ConvertReportFonts</member>
        public void ConvertReportFonts(string directory, string logfile, string requiredReportVersion, string newReportVersion)
        {
            if (SuppressUI != 0)
            {
                throw new InvalidOperationException("ConvertReportFonts cannot be called while SuppressUI is set.");
            }
            try
            {
                StreamWriter writer = null;
                if (logfile != null && logfile.Length > 0)
                {
                    writer = File.AppendText(logfile);
                }
                // The writer is null when no log file is given. A using block accepts null, so in
                // that case nothing is written.
                using (writer)
                {
                    ReportConnector connector = new ReportConnector(null);
                    ReportDocument crystalReport = new ReportDocument();

                    using (StatusBox statusBox = new StatusBox())
                    {
                        statusBox.StatusText = "Searching for reports...";
                        statusBox.ProgressBar.Style = ProgressBarStyle.Continuous;
                        statusBox.Show();
                        Application.DoEvents();

                        string[] fileNames = Directory.GetFiles(directory, "*.rpt", SearchOption.AllDirectories);
                        statusBox.ProgressBar.Maximum = fileNames.Length;

                        foreach (string fileName in fileNames)
                        {
                            bool done = false;
                            int fails = 0;
                            while (!done)
                            {
                                try
                                {
                                    statusBox.StatusText = String.Format("Analyzing {0}...", Path.GetFileName(fileName));
                                    Application.DoEvents();
                                    crystalReport.Close();
                                    crystalReport.Load(fileName, OpenReportMethod.OpenReportByTempCopy);
                                    // A file must carry the required version keyword and must not
                                    // yet carry the new one. Only then is it converted.
                                    if (!crystalReport.SummaryInfo.KeywordsInReport.Contains(requiredReportVersion))
                                    {
                                        if (writer != null)
                                        {
                                            writer.WriteLine("\"{0}\" is not version {1}. Not converted.", fileName, requiredReportVersion);
                                        }
                                    }
                                    else if (crystalReport.SummaryInfo.KeywordsInReport.Contains(newReportVersion))
                                    {
                                        if (writer != null)
                                        {
                                            writer.WriteLine("\"{0}\" is already version {1}. No conversion needed.", fileName, newReportVersion);
                                        }
                                    }
                                    else
                                    {
                                        statusBox.StatusText = String.Format("Converting {0}...", Path.GetFileName(fileName));
                                        Application.DoEvents();
                                        // A backup is written first with the last character of the
                                        // name replaced by "_", so "a.rpt" becomes "a.rp_".
                                        File.Copy(fileName, fileName.Substring(0, fileName.Length - 1) + "_", true);
                                        connector.ConvertFonts(crystalReport.ReportClientDocument);
                                        // The keyword is replaced, so on a later run this file
                                        // fails the required-version check.
                                        crystalReport.SummaryInfo.KeywordsInReport = "Converted to version " + newReportVersion;
                                        crystalReport.SaveAs(fileName);
                                        if (writer != null)
                                        {
                                            writer.WriteLine("\"{0}\" converted successfully. ", fileName);
                                        }
                                    }
                                    statusBox.ProgressBar.Increment(1);
                                    done = true;
                                }
                                catch (Exception e)
                                {
                                    string backupFileName = fileName.Substring(0, fileName.Length - 1) + "_";
                                    if (File.Exists(backupFileName))
                                    {
                                        // After any error the file is restored from its backup and
                                        // tried again. Once six attempts have failed, the file is
                                        // logged and skipped.
                                        File.Copy(backupFileName, fileName, true);
                                    }
                                    if (++fails > 5)
                                    {
                                        if (writer != null)
                                        {
                                            writer.WriteLine("\"{0}\" not converted due to the following error: {1}", fileName, e.GetBaseException().Message);
                                        }
                                        done = true;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception f)
            {
                // Errors are shown in a message box instead of being thrown. This member needs the
                // UI to be enabled anyway.
                MessageBox.Show(f.GetBaseException().Message, "Report Conversion Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        // CheckForERPTables ------------------------------------------------
        // Determine if a report has ERP tables.
        /// <member>CheckForERPTables</member>
        public bool CheckForERPTables()
        {
            Trace(this);
            ReportConnector connectionConverter = new ReportConnector(null);
            return connectionConverter.HasERPTables(ReportClientDocument);
        }
        // SetTrace ---------------------------------------------------
        // Turns tracing on/off.  If filename is supplied, tracing is turned on, 
        // else tracing is turned off.
        /// <member>SetTrace</member>
        public void SetTrace(string filename)
        {
            // This is set before Trace runs so that the SetTrace call itself is logged. Passing
            // null turns tracing off, because Trace returns at once while the filename is null.
            _traceFilename = filename;
            Trace(this, filename);
        }

        internal static void Trace(object instance, params object[] parameters)
        {
            if (_traceFilename == null)
            {
                return;
            }

            // Prevent trace of Crystal Reports business logic as it would 
            // cause recursion.
            foreach (StackFrame frame in new StackTrace(2).GetFrames())
            {
                if (frame.GetMethod().DeclaringType.Assembly == typeof(Report).Assembly)
                {
                    return;
                }
            }

            // The file is opened in append mode and closed again on every call, so each entry is
            // flushed before the member continues.
            using (StreamWriter writer = File.AppendText(_traceFilename)) 
            {
                // Frame 1 is the public member that called Trace. Its name and its declared
                // parameters are what get written to the log.
                MethodBase method = new StackFrame(1).GetMethod();
                ParameterInfo[] mpis = method.GetParameters();
                writer.Write("{0}.{1}", method.DeclaringType.Name, method.Name);
                try
                {
                    // Instances are labelled by a "Name" property read through reflection. Types
                    // that have no such property fail here, and the label is simply left off.
                    string name = (string) instance.GetType().InvokeMember("Name", BindingFlags.GetProperty, null, instance, null);
                    writer.Write(" ({0})", name);
                } catch
                {
                }
                writer.WriteLine();
                int i = 0;
                foreach (object parameter in parameters)
                {
                    string parameterValue = "[null]";
                    if (parameter != null)
                    {
                        parameterValue = parameter.ToString();
                        // Only objects from this assembly get their Name appended, because their
                        // ToString gives only the type name.
                        if (parameter.GetType().Assembly == typeof(Report).Assembly)
                        {
                            try
                            {
                                string name = (string)parameter.GetType().InvokeMember("Name", BindingFlags.GetProperty, null, parameter, null);
                                parameterValue = parameterValue + " (" + name + ")";
                            }
                            catch
                            {
                            }
                        }
                    }
                    // The values are matched to the caller's declared parameters by position.
                    // Property setters therefore show up under their single parameter, "value".
                    writer.WriteLine("   {0}={1}", mpis[i++].Name, parameterValue);
                }
                writer.WriteLine();
            }
        }

        #region IDisposable Members
        public void Dispose()
        {
            ((IDisposable)_crystalReport).Dispose();
            // The provider is disposed only if it was ever created.
            if (_rsa != null)
            {
                _rsa.Dispose();
            }
            _rsa = null;
        }
        #endregion
    }
}

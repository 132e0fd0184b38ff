/*
 * Runs a wizard that finds report files under a folder and converts the ones the user checks to a
 * new database connection, moving through five steps that ShowPanel selects by _panelNumber.
 * Settings come from an INI file named after the executable, from a client-server settings file
 * and from an SQL settings file, and they fill the connection fields in mainForm_Load.
 * BuildConnectionString fills a connection string template with the entered values and proves it
 * by opening a connection before the report list is shown. Searching and converting each run on
 * one worker thread held in _workerThread, which uses Invoke for every control access, shares the
 * single _report object, and polls _stopThread between files. Closing the form while a worker runs
 * is postponed until that worker's cleanup calls Close.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Reflection;
using System.Drawing;
using System.Data;
using System.Data.Common;
using System.Data.Odbc;
using System.Data.OleDb;
using System.Text;
using System.Threading;
using System.Runtime.InteropServices;
using System.Security.Principal;
using System.Windows.Forms;
using RenteTo.ReportConversion.Properties;
using RenteTo.Reporting;

namespace RenteTo.ReportConversion {
    public partial class mainForm : Form {

        /// <summary>
        /// Set on the UI thread and read by the worker between files; volatile so the worker sees
        /// the change without caching it.
        /// </summary>
        private volatile bool _stopThread;
        private string _connectionString;
        private string _conversionFilename;
        private string _conversionKey;
        private string _prConversionKey;
        private string _sqlWindowsUsername;
        private string _sqlSQLUsername;
        private string _sqlSQLPassword;
        private Thread _workerThread;
        /// <summary>
        /// Whether any report is checked, kept so the search cleanup can apply it to the Next
        /// button after the worker ends.
        /// </summary>
        private bool _enableNextButton;
        /// <summary>
        /// Set when the user closes the form during a worker run, so the worker's cleanup closes it
        /// once the thread is done.
        /// </summary>
        private bool _closeForm;
        /// <summary>
        /// Guards ResizeReportListViewColumns against re-entry, because setting a column width
        /// raises ColumnWidthChanged again.
        /// </summary>
        private bool _resizingColumns;

		// Reads a value from an INI file
		[DllImport("kernel32.dll", CharSet=CharSet.Auto, EntryPoint="GetPrivateProfileString")]
		static extern int GetPrivateProfileStringWin32( string lpAppName, string lpKeyName, string lpDefault, StringBuilder lpReturnedString, int nSize, string lpFileName);

		/// <summary>
		/// Uses the kernel32 import when Win32.OnWindows is true, otherwise
		/// Win32.GetPrivateProfileString, with the same arguments either way.
		/// </summary>
		static int GetPrivateProfileString( string lpAppName, string lpKeyName, string lpDefault, StringBuilder lpReturnedString, int nSize, string lpFileName) =>
			Win32.OnWindows ? GetPrivateProfileStringWin32(lpAppName, lpKeyName, lpDefault, lpReturnedString, nSize, lpFileName)
				: Win32.GetPrivateProfileString(lpAppName, lpKeyName, lpDefault, lpReturnedString, nSize, lpFileName);

        /// <summary>
        /// Current wizard step from 0 to 4; Back and Next change it and undo the change when
        /// ShowPanel returns false.
        /// </summary>
        private int _panelNumber;
        /// <summary>
        /// One Report instance is reused for every file by both the search and the conversion
        /// worker, and is disposed in mainForm_FormClosed.
        /// </summary>
        private Report _report = new Report();

        public mainForm() {
            InitializeComponent();
            reportListView.DoubleBuffering(true);
        }

        /// <summary>
        /// Index 0 and 1 use the logon panel, with host name and port shown only for index 1; index
        /// 2 swaps in the SQL login panel. The order comes from the three items added in
        /// mainForm_Load.
        /// </summary>
        private void connectionTypeComboBox_SelectedIndexChanged(object sender, EventArgs e) {
            bool visible = (connectionTypeComboBox.SelectedIndex == 1);
            pvxHostNameTextBox.Visible = visible;
            pvxHostNameLabel.Visible = visible;
            pvxPortNumberNumeric.Visible = visible;
            pvxPortNumberLabel.Visible = visible;
            sqlDriverLoginPanel.Visible = (connectionTypeComboBox.SelectedIndex == 2);
            pvxDriverLogonPanel.Visible = (connectionTypeComboBox.SelectedIndex != 2);
        }

        /// <summary>
        /// Switching to Windows authentication stashes whatever SQL credentials were typed and
        /// shows the current Windows user read-only; switching back restores the stashed values, so
        /// typed SQL credentials survive a round trip.
        /// </summary>
        private void sqlAuthenticationComboBox_SelectedIndexChanged(object sender, EventArgs e) {
            if (sqlAuthenticationComboBox.SelectedIndex == 0) {
                _sqlSQLUsername = sqlUsernameTextBox.Text;
                _sqlSQLPassword = sqlPasswordTextBox.Text;
                sqlUsernameTextBox.Text = _sqlWindowsUsername;
                sqlUsernameTextBox.Enabled = false;
                sqlPasswordTextBox.Text = string.Empty;
                sqlPasswordTextBox.Enabled = false;
            } else {
                sqlUsernameTextBox.Text = _sqlSQLUsername;
                sqlUsernameTextBox.Enabled = true;
                sqlPasswordTextBox.Text = _sqlSQLPassword;
                sqlPasswordTextBox.Enabled = true;
            }
        }

        private string[] GetSQLSettings(string sqlSettingsFilename, string sectionName) {
            bool sectionFound = false;
            string[] sqlSettings = new string[4];
            for (int i = 0; i < 4; i++) {
                sqlSettings[i] = string.Empty;
            }
            try {
                string line;
                using (StreamReader sqlSettingsFile = File.OpenText(sqlSettingsFilename)) {
                    while ((line = sqlSettingsFile.ReadLine()) != null) {
                        // sectionFound keeps only the result of the last line tested, so after the
                        // loop it is true only when the header was actually reached.
                        sectionFound = line.Trim().Equals(sectionName, StringComparison.OrdinalIgnoreCase);
                        if (sectionFound) {
                            break;
                        }
                    }
                    if (sectionFound) {
                        for (int i = 0; i < 4; i++) {
                            line = sqlSettingsFile.ReadLine();
                            if (line == null) {
                                break;
                            }
                            if (line.StartsWith("@@")) {
                                line = line.Substring(1);
                            } else if (line.StartsWith("@")) {
                                break;
                            }
                            sqlSettings[i] = line;
                        }
                    }
                }
            } catch {
                return null;
            }
            return sqlSettings;
        }

		/// <summary>
		/// Picks the provider from the string itself: a "Provider" key (matched case-insensitively
		/// by DbConnectionStringBuilder) means OLE DB, anything else is handed to ODBC.
		/// </summary>
		private bool IsOleDB(string connectionString) {
			DbConnectionStringBuilder connectionStringBuilder = new DbConnectionStringBuilder() { ConnectionString =  connectionString}; 
			return connectionStringBuilder.ContainsKey("Provider");
		}

		/// <summary>
		/// Fills the template of the selected connection type with the form's values, then opens a
		/// connection to check it. Returns false after showing the base exception message, which
		/// keeps the wizard on the connection step.
		/// </summary>
		private bool BuildConnectionString() {
            // Trailing backslashes and spaces are removed so the directory substitutes cleanly
            // into the template.
            pvxDirectoryTextBox.Text = pvxDirectoryTextBox.Text.TrimEnd(new char[] { '\\', ' ' });
            bool isSQL = connectionTypeComboBox.SelectedIndex == 2;
            // The combo items are KeyValuePairs whose Value is the raw template read from the INI
            // file.
            _connectionString = ((KeyValuePair<string, string>)connectionTypeComboBox.SelectedItem).Value;
            if (!isSQL) {
                // Non-SQL templates use *name* placeholders; the port comes from the numeric
                // control's displayed text.
                _connectionString = _connectionString.Replace("*directory*", pvxDirectoryTextBox.Text);
                _connectionString = _connectionString.Replace("*username*", pvxUsernameTextBox.Text);
                _connectionString = _connectionString.Replace("*password*", pvxPasswordTextBox.Text);
                _connectionString = _connectionString.Replace("*company*", pvxCompanyTextBox.Text);
                _connectionString = _connectionString.Replace("*hostname*", pvxHostNameTextBox.Text);
                _connectionString = _connectionString.Replace("*portnumber*", pvxPortNumberNumeric.Text);
            } else {
                // The SQL item holds two templates joined by '\n' in mainForm_Load: the Windows
                // authentication one first, the SQL authentication one second, chosen here by the
                // authentication combo index.
                string[] connectionStrings = _connectionString.Split(new char[] { '\n' });
                if (sqlAuthenticationComboBox.SelectedIndex == 0) {
                    _connectionString = connectionStrings[0];
                } else {
                    _connectionString = connectionStrings[1];
                }
                _connectionString = _connectionString.Replace("{dsn}", sqlServerNameTextBox.Text);
                _connectionString = _connectionString.Replace("{username}", sqlUsernameTextBox.Text);
                _connectionString = _connectionString.Replace("{password}", sqlPasswordTextBox.Text);
            }
            try {
				using (IDbConnection connection = (IsOleDB(_connectionString)) ? new OleDbConnection(_connectionString) : new OdbcConnection(_connectionString) as IDbConnection)
				{
                    connection.Open();
                    if (isSQL) {
                        // For SQL the login is checked by switching to the system database and
                        // then to the company database, whose name is "MAS_" plus the company
                        // code; failure on the company switch is reported as an invalid company
                        // code.
                        connection.ChangeDatabase("MAS_SYSTEM");
                        try {
                            connection.ChangeDatabase("MAS_" + sqlCompanyTextBox.Text);
                        } catch {
                            throw new Exception("Invalid company code.");
                        }
                    } else {
                        // For the other types a query against the company table proves the
                        // directory points at valid data; ExecuteNonQuery is enough since only
                        // success matters.
                        IDbCommand command = connection.CreateCommand();
                        command.CommandText = "select * from SY_Company";
                        try {
                            command.ExecuteNonQuery();
                        } catch {
                            throw new Exception("Invalid ERP location.");
                        }
                    }
                }
            } catch (Exception exception) {
				MessageBox.Show((IWin32Window)this, exception.GetBaseException().Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return false;
            }
            // Only after a successful test are the extra keys appended for SQL, so the tested
            // string is the plain one and _connectionString ends up carrying the prefixes and both
            // database names for the conversion.
            if (isSQL) {
                DbConnectionStringBuilder connectionStringBuilder = new DbConnectionStringBuilder();
                connectionStringBuilder.ConnectionString = _connectionString;
                connectionStringBuilder["ERP System Prefixes"] = "SY_|CM_|MD_|PL_|VI_|CU_";
                connectionStringBuilder["ERP System Database"] = "MAS_SYSTEM";
                connectionStringBuilder["ERP Company Database"] = "MAS_" + sqlCompanyTextBox.Text;
                _connectionString = connectionStringBuilder.ConnectionString;
            }
            return true;
        }

        /// <summary>
        /// Search is offered only while the typed path is an existing directory.
        /// </summary>
        private void reportPathTextBox_TextChanged(object sender, EventArgs e) {
            reportSearchButton.Enabled = Directory.Exists(reportPathTextBox.Text);
        }

        private void reportPathBrowseButton_Click(object sender, EventArgs e) {
            FolderBrowserDialog folderBrowserDialog = new FolderBrowserDialog();
            folderBrowserDialog.SelectedPath = reportPathTextBox.Text;
            if (folderBrowserDialog.ShowDialog(this) == DialogResult.OK && folderBrowserDialog.SelectedPath != null) {
                reportPathTextBox.Text = folderBrowserDialog.SelectedPath;
            }
        }

        /// <summary>
        /// Worker thread body: lists every .rpt file under the folder and its subfolders, adding to
        /// the list view only those that use the ERP tables and are not already stamped with the
        /// matching conversion key. All control access goes through Invoke since this runs off the
        /// UI thread.
        /// </summary>
        private void SearchForReports(object path) {
            Action<string> AddToReportListView = (string reportPath) => {
                reportListView.BeginUpdate();
                try {
                    ListViewItem listViewItem = reportListView.Items.Add(Path.GetFileName(reportPath));
                    listViewItem.SubItems.Add(Path.GetDirectoryName(reportPath));
                    listViewItem.Tag = reportPath;
                } finally {
                    reportListView.EndUpdate();
                }
            };
            Action<decimal> ShowSearchProgress = (decimal progress) => {
                reportSearchProgressLabel.Text = progress.ToString("##0%");
            };
            try {
                string[] reportPaths = Directory.GetFiles((string)path, "*.rpt", SearchOption.AllDirectories);
                decimal progressCount = 0;
                decimal progressMax = (decimal)reportPaths.Length;
                foreach (string reportPath in reportPaths) {
                    if (_stopThread) {
                        return;
                    }
                    // Progress is taken before the count is incremented, so four files show 0%,
                    // 25%, 50% and 75%; the "##0%" format multiplies by 100. With no files the
                    // loop body never runs, so there is no division by zero.
                    decimal progress = progressCount++ / progressMax;
                    Invoke(ShowSearchProgress, progress);
                    // Loops only so that the Retry choice below can reload the same file; every
                    // other path breaks out or returns.
                    while (true) {
                        try {
                            _report.Load(reportPath);
                            if (!_report.CheckForERPTables()) {
                                break;
                            }
                            bool isPayrollReport = _report.IsPayrollReport();
                            string kwInReport = _report.KeywordsInReport ?? string.Empty;
                            // Payroll reports are checked against the payroll key, others against
                            // the normal key; a case-insensitive match in the keywords means the
                            // report was already converted and is skipped.
                            string conversionKey = isPayrollReport ? _prConversionKey : _conversionKey;
                            if (kwInReport.IndexOf(conversionKey, StringComparison.OrdinalIgnoreCase) > -1)
                            {
                                break;
                            }
                            Invoke(AddToReportListView, reportPath);
                            break;
                        } catch (Exception exception) {
                            DialogResult dialogResult = (DialogResult)Invoke((Func<DialogResult>)(() => {
                                return MessageBox.Show(this, exception.GetBaseException().Message + "\n\n" + reportPath,
                                        "Error", MessageBoxButtons.AbortRetryIgnore);
                            }));
                            // Retry reloads the same file, Abort ends the whole search, and Ignore
                            // skips to the next file.
                            if (dialogResult == DialogResult.Retry) {
                                continue;
                            } else if (dialogResult == DialogResult.Abort) {
                                return;
                            } else {
                                break;
                            }
                        }
                    }
                }
            } catch (Exception exception) {
                // Failures outside a single file, such as the folder scan itself, end the search
                // with one message.
                Invoke((Action)(() => {
                    MessageBox.Show(this, exception.GetBaseException().Message, "Error", MessageBoxButtons.OK);
                }));
            } finally {
                //---------------------------
                // clean everything up
                Action CleanUp = new System.Action(() => {
                    // Runs on every exit path, including stop and abort, to restore the controls
                    // disabled by reportSearchButton_Click and clear the worker state; Next gets
                    // the checked state saved in _enableNextButton.
                    reportSearchProgressLabel.Text = string.Empty;
                    reportPathTextBox.Enabled = true;
                    reportPathBrowseButton.Enabled = true;
                    reportSelectAllButton.Enabled = (reportListView.Items.Count > 0);
                    reportClearButton.Enabled = (reportListView.Items.Count > 0);
                    reportSearchButton.Enabled = true;
                    reportSearchButton.Text = "&Search";
                    backButton.Enabled = true;
                    nextButton.Enabled = _enableNextButton;
                    _workerThread = null;
                    _stopThread = false;
                    Cursor = Cursors.Default;
                    // A close requested during the search was cancelled in mainForm_FormClosing;
                    // it is carried out here now that _workerThread is null.
                    if (_closeForm) {
                        Close();
                    }
                });
				Invoke(CleanUp);
            }
        }

        /// <summary>
        /// Acts as Start or Stop depending on whether a worker exists. Stop only raises the flag
        /// and disables the button, since the worker notices the flag before its next file and
        /// re-enables the button in its cleanup.
        /// </summary>
        private void reportSearchButton_Click(object sender, EventArgs e) {
            if (_workerThread == null) {
                reportPathTextBox.Enabled = false;
                reportPathBrowseButton.Enabled = false;
                reportSelectAllButton.Enabled = false;
                reportClearButton.Enabled = false;
                backButton.Enabled = false;
                nextButton.Enabled = false;
                reportSearchButton.Text = "&Stop";
                Cursor = Cursors.AppStarting;
                _workerThread = new Thread(SearchForReports);
                _workerThread.Start(reportPathTextBox.Text);
            } else {
                _stopThread = true;
                reportSearchButton.Enabled = false;
            }
        }

        private void reportSelectAllButton_Click(object sender, EventArgs e) {
            foreach (ListViewItem reportListViewItem in reportListView.Items) {
                reportListViewItem.Checked = true;
            }
        }

        private void reportClearButton_Click(object sender, EventArgs e) {
            reportListView.Items.Clear();
            reportSelectAllButton.Enabled = false;
            reportClearButton.Enabled = false;
            nextButton.Enabled = false;
        }

        /// <summary>
        /// Rescans all items so Next tracks whether at least one report is checked. While a search
        /// runs the button is left alone and the result waits in _enableNextButton.
        /// </summary>
        private void reportListView_ItemChecked(object sender, ItemCheckedEventArgs e) {
            _enableNextButton = false;
            foreach (ListViewItem reportListViewItem in reportListView.Items) {
                if (reportListViewItem.Checked) {
                    _enableNextButton = true;
                }
            }
            if (_workerThread == null) {
                nextButton.Enabled = _enableNextButton;
            }
        }

        /// <summary>
        /// Gives the path column the remaining width: a 397-wide list with a 270-wide first column
        /// leaves 397 - 270 - 22 = 105. A non-positive result becomes 1.
        /// </summary>
        private void ResizeReportListViewColumns() {
            if (!_resizingColumns) {
                _resizingColumns = true;
                int width = reportListView.Size.Width - reportListView.Columns[0].Width - 22;
                reportListView.Columns[1].Width = (width > 0) ? width : 1;
                _resizingColumns = false;
            }
        }

        private void reportListView_ColumnWidthChanged(object sender, ColumnWidthChangedEventArgs e) {
            ResizeReportListViewColumns();
        }

        private void reportListView_Resize(object sender, EventArgs e) {
            ResizeReportListViewColumns();
        }

        /// <summary>
        /// Worker thread body for step 4: converts each checked report in place, logging one block
        /// of lines per report and stepping the progress bar whether it succeeded or failed.
        /// </summary>
        private void ConvertReports() {
            List<string> reportPaths = new List<string>();
            // Checked paths are gathered on the UI thread before the loop so the worker reads the
            // list view only once.
            Invoke(new Action(() => {
                foreach (ListViewItem reportListViewItem in reportListView.Items) {
                    if (reportListViewItem.Checked) {
                        reportPaths.Add((string)reportListViewItem.Tag);
                    }
                }
                convertingProgressBar.Maximum = reportPaths.Count;
            }));
            Action<string> AppendConvertingLine = (string line) => {
                convertingTextBox.AppendText(line);
                convertingTextBox.AppendText("\r\n");
            };
            Action StepConvertingProgressBar = () => {
                convertingProgressBar.Increment(1);
            };
            try {
                foreach (string reportPath in reportPaths) {
                    if (_stopThread) {
                        return;
                    }
                    Invoke(AppendConvertingLine, string.Format("Report: {0}", reportPath));
                    try {
                        // Attributes are reset to Normal, which clears read-only, so the copy can
                        // be overwritten and the report saved over.
                        File.SetAttributes(reportPath, FileAttributes.Normal);
                        // Keeps a backup beside the report by replacing the last character of the
                        // name with '_', e.g. "Sales.rpt" becomes "Sales.rp_"; an existing backup
                        // is overwritten.
                        File.Copy(reportPath, reportPath.Substring(0, reportPath.Length - 1) + "_", true);
                        _report.Load(reportPath);
                        bool isPayrollReport = _report.IsPayrollReport();
                        string dataConnectionFileName = _conversionFilename;
                        string versionType = isPayrollReport ? "P/R " : string.Empty;
                        string conversionKey = isPayrollReport ? _prConversionKey : _conversionKey;
                        _report.ConvertReport(_connectionString, dataConnectionFileName);
                        string[] conversionWarnings = null;
                        // ConversionWarnings is looked up by reflection, so warnings are logged
                        // only when the Report type exposes that property and it returns a string
                        // array.
                        PropertyInfo property = _report.GetType().GetProperty("ConversionWarnings");
                        if (property != null) {
                            conversionWarnings = property.GetGetMethod().Invoke(_report, null) as string[];
                        }
                        if (conversionWarnings != null) {
                            foreach (string conversionWarning in conversionWarnings) {
                                Invoke(AppendConvertingLine, string.Format("Warning: {0}", conversionWarning));
                            }
                        }
						// Stamps the keywords with the key that SearchForReports looks for, so a
						// converted report is skipped by later searches; payroll reports get "P/R
						// " before the payroll key.
						_report.KeywordsInReport = "Converted to version " + versionType + conversionKey;
						_report.SaveAs(reportPath);
                        Invoke(AppendConvertingLine, "Status: Complete");
                        Invoke(AppendConvertingLine, string.Empty);
                    } catch (Exception exception) {
                        Invoke(AppendConvertingLine, string.Format("Error: {0}", exception.GetBaseException().Message));
                        Invoke(AppendConvertingLine, "Status: Failed");
                        Invoke(AppendConvertingLine, string.Empty);
                    }
                    Invoke(StepConvertingProgressBar);
                }
            } finally {
                //---------------------------
                // clean everything up
                Invoke(new Action(() => {
                    // Runs even when the loop stops early: Next becomes Save for the log and
                    // Cancel becomes Done, and a deferred close is carried out.
                    _workerThread = null;
                    nextButton.Text = "&Save";
                    nextButton.Visible = true;
                    cancelButton.Text = "&Done";
                    SetRichTextBox(captionRichTextBox, Resources.ConversionDone, 10.0f, true);
                    if (_closeForm) {
                        Close();
                    }
                }));
            }
        }

        /// <summary>
        /// Writes the conversion log to a text file chosen by the user; a write error shows its
        /// message and reopens the dialog, while cancelling the dialog ends without saving.
        /// </summary>
        private void SaveResults() {
            SaveFileDialog resultsSaveFileDialog = new SaveFileDialog();
            resultsSaveFileDialog.AddExtension = true;
            resultsSaveFileDialog.Filter = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*";
            resultsSaveFileDialog.OverwritePrompt = true;
            resultsSaveFileDialog.Title = "Save Crystal Reports Conversion Results";
            // The first ten characters of the sortable "s" format are the date part, giving a
            // default name like ReportConversion_2020-01-31.txt.
            resultsSaveFileDialog.FileName = string.Format("ReportConversion_{0}.txt", DateTime.Now.ToString("s").Substring(0, 10));
            while (true) {
                try {
                    if (resultsSaveFileDialog.ShowDialog(this) == DialogResult.OK) {
                        using (StreamWriter resultsFile = File.CreateText(resultsSaveFileDialog.FileName)) {
                            resultsFile.WriteLine(convertingTextBox.Text);
                        }
                    }
                } catch (Exception exception) {
                    MessageBox.Show(this, exception.GetBaseException().Message, "Error", MessageBoxButtons.OK);
                    continue;
                }
                break;
            }
        }

        /// <summary>
        /// Returns an empty string when the section or key is absent, which callers use to detect
        /// missing settings; values are read into a 2048-character buffer.
        /// </summary>
        private string ReadConversionFile(string section, string key) {
			StringBuilder stringBuilder = new StringBuilder(2048);
			GetPrivateProfileString(section, key, string.Empty, stringBuilder, stringBuilder.Capacity, _conversionFilename);
			return stringBuilder.ToString();
		}

        /// <summary>
        /// Looks for the first non-empty line after an "[Active Server]" header and splits it on
        /// ';'. With at least three parts the first is the server name and everything after the
        /// second ';' is the path, so "srv;x;D:\data;more" gives "srv" and "D:\data;more". With no
        /// header or fewer parts, and on any exception, both ref values are left unchanged.
        /// </summary>
        private void ReadClientServerSettings(string clientServerSettingsFilename, ref string serverName, ref string serverPath) {
            try {
                string activeServer = string.Empty;
                string[] parts;
                using (StreamReader clientServerSettingsFile = File.OpenText(clientServerSettingsFilename)) {
                    while (!clientServerSettingsFile.EndOfStream) {
                        if (clientServerSettingsFile.ReadLine().Trim().Equals("[Active Server]", StringComparison.OrdinalIgnoreCase)) {
                            while (!clientServerSettingsFile.EndOfStream) {
                                if ((activeServer = clientServerSettingsFile.ReadLine().Trim()) != string.Empty) {
                                    break;
                                }
                            }
                            break;
                        }
                    }
                }
                parts = activeServer.Split(new char[] { ';' });
                if (parts.Length > 2) {
                    serverName = parts[0].Trim();
                    // Skipping the first two parts plus their two separators keeps any further
                    // semicolons inside the path.
                    serverPath = activeServer.Substring(parts[0].Length + parts[1].Length + 2).Trim();
                }
            } catch { }
        }

        /// <summary>
        /// Turns resource text into formatted rich text: literal "\n" sequences become line breaks,
        /// the first line is made bold at bigFontSize, the rest can be indented 20 pixels, and the
        /// character after the first '&amp;' is underlined like a mnemonic.
        /// </summary>
        private void SetRichTextBox(RichTextBox richTextBox, string text, float bigFontSize, bool indent) {
            text = text.Replace("\\n", "\n");
            // The index is taken before the '&' characters are removed, so it then points at the
            // following character: "Go &Next" gives index 3, which is 'N' in "Go Next".
            int index = text.IndexOf('&');
            text = text.Replace("&", string.Empty);
            int linefeed = text.IndexOf('\n');
            richTextBox.Text = text;
            Font font = richTextBox.Font;
            if (linefeed != -1) {
                richTextBox.Select(0, linefeed);
                Font bigFont = new Font(font.FontFamily, bigFontSize, FontStyle.Bold);
                richTextBox.SelectionFont = bigFont;
                richTextBox.Select(linefeed, text.Length - linefeed);
                richTextBox.SelectionFont = font;
                if (indent) {
                    // Skips the run of blank lines after the heading, so for "Title\n\nBody" the
                    // indent starts at index 7 where "Body" begins.
                    for (; text[linefeed] == '\n'; linefeed++) ;
                    richTextBox.Select(linefeed, text.Length - linefeed);
                    richTextBox.SelectionIndent = 20;
                }
            }
            if (index != -1) {
                richTextBox.Select(index, 1);
                Font underlined = new Font(font, FontStyle.Underline);
                richTextBox.SelectionFont = underlined;
            }
            richTextBox.Select(0, 0);
        }

        private void HidePanels() {
            textPanel.Visible = false;
            connectionPanel.Visible = false;
            selectReportsPanel.Visible = false;
            convertingReportsPanel.Visible = false;
            nextButton.Text = "&Next >";
        }

        /// <summary>
        /// Shows wizard step panelNumber: 0 welcome, 1 connection, 2 report selection, 3
        /// confirmation, 4 conversion. Returns false only when step 2 fails to build a working
        /// connection string, so the caller can undo its step change.
        /// </summary>
        private bool ShowPanel(int panelNumber) {
            switch (panelNumber) {
                case 0:
                    HidePanels();
                    SetRichTextBox(bigRichTextBox, Resources.WelcomeText, 12.0f, false);
                    textPanel.Visible = true;
                    backButton.Enabled = false;
                    break;
                case 1: //Collect Connection Strings
                    HidePanels();
                    SetRichTextBox(captionRichTextBox, Resources.SelectReportsPanelCaption, 10.0f, true);
                    backButton.Enabled = true;
                    nextButton.Enabled = true;
                    connectionPanel.Visible = true;
                    break;
                case 2:
                    // The connection is validated before leaving step 1, so a bad login never
                    // reaches report selection or conversion.
                    if (!BuildConnectionString()) {
                        return false;
                    }
                    HidePanels();
                    SetRichTextBox(captionRichTextBox, Resources.SelectReportsPanelCaption, 10.0f, true);
                    backButton.Enabled = true;
                    nextButton.Enabled = false;
                    // Next is offered only if some report is already checked, such as when
                    // returning from step 3.
                    foreach (ListViewItem reportListViewItem in reportListView.Items) {
                        if (reportListViewItem.Checked) {
                            nextButton.Enabled = true;
                            break;
                        }
                    }
                    selectReportsPanel.Visible = true;
                    break;
                case 3:
                    HidePanels();
                    SetRichTextBox(bigRichTextBox, Resources.ConvertText, 12.0f, false);
                    textPanel.Visible = true;
                    nextButton.Text = "&Finish";
                    break;
                case 4:
                    HidePanels();
                    SetRichTextBox(captionRichTextBox, Resources.ConvertingReportsPanelSmallCaption, 10.0f, true);
                    // Back and Next are hidden during conversion; ConvertReports makes Next
                    // visible again as Save when it finishes.
                    backButton.Visible = false;
                    nextButton.Visible = false;
                    _workerThread = new Thread(ConvertReports);
                    _workerThread.Start();
                    convertingReportsPanel.Visible = true;
                    break;
            }
            return true;
        }

        private void backButton_Click(object sender, EventArgs e) {
            _panelNumber--;
            if (!ShowPanel(_panelNumber)) {
                _panelNumber++;
            }
        }

        private void nextButton_Click(object sender, EventArgs e) {
            // On the last step Next has been relabelled Save, so it saves the log instead of
            // advancing.
            if (_panelNumber == 4) {
                SaveResults();
            } else {
                _panelNumber++;
                if (!ShowPanel(_panelNumber)) {
                    _panelNumber--;
                }
            }
        }

        private void cancelButton_Click(object sender, EventArgs e) {
            Close();
        }

        /// <summary>
        /// Gathers defaults before showing step 0, reading in order the INI keys, the client-server
        /// settings and the SQL settings, then fills the connection type combo.
        /// </summary>
        private void mainForm_Load(object sender, EventArgs e) {
            Assembly assembly = Assembly.GetExecutingAssembly();
            string assemblyLocation = _conversionFilename = assembly.Location;
            // The INI file shares the executable's path with its last four characters replaced,
            // e.g. "Tool.exe" becomes "Tool.ini".
            _conversionFilename = _conversionFilename.Substring(0, _conversionFilename.Length - 4) + ".ini";
            string spawnLocation = Path.GetDirectoryName(assemblyLocation);
            // The base folder for all further lookups is the parent of the executable's folder.
            spawnLocation = Path.GetDirectoryName(spawnLocation);
            _conversionKey = ReadConversionFile("Version", "Key");
            if (_conversionKey == string.Empty) {
                MessageBox.Show(this, "Missing version key.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                Close();
            }
            // Payroll reports fall back to the normal key when no payroll key is configured.
            _prConversionKey = ReadConversionFile("Version", "prkey");
            if (_prConversionKey == string.Empty) {
                _prConversionKey = _conversionKey;
            }
            // When the session file is not found under the base folder, the server name and the
            // base folder are taken from the client-server settings instead; spawnLocation is
            // passed by ref so it may be replaced by the server path.
            if (!File.Exists(Path.Combine(spawnLocation, @"SY\SY_Session.pvc"))) {
                string clientServerSettingsFilename = Path.Combine(spawnLocation, @"Launcher\sota.ini");
                string serverName = string.Empty;
                ReadClientServerSettings(clientServerSettingsFilename, ref serverName, ref spawnLocation);
                pvxHostNameTextBox.Text = serverName;
                sqlServerNameTextBox.Text = serverName;
            }
            int connectionTypeIndex = 0;
            string sqlSettingsFilename = Path.Combine(spawnLocation, @"Home\massql.settings");
            // A readable SQL settings file makes SQL the default connection type; the reporting
            // section supplies the server and user name, and a blank or "*" entry falls back to
            // the application section's value.
            string[] sqlSettings = GetSQLSettings(sqlSettingsFilename, "@Application");
            if (sqlSettings != null) {
                string[] sqlReportingSettings = GetSQLSettings(sqlSettingsFilename, "@Reporting");
                if (sqlReportingSettings[1].Trim() == "*" || sqlReportingSettings[1].Trim() == string.Empty) {
                    sqlReportingSettings[1] = sqlSettings[1];
                }
                if (sqlReportingSettings[2].Trim() == "*" || sqlReportingSettings[2].Trim() == string.Empty) {
                    sqlReportingSettings[2] = sqlSettings[2];
                }
                connectionTypeIndex = 2;
                sqlServerNameTextBox.Text = sqlReportingSettings[1];
                sqlUsernameTextBox.Text = sqlReportingSettings[2];
            }
            // Must be set before the authentication index changes, because that change runs the
            // handler, which stores the user name just loaded as the SQL user and shows this
            // Windows name instead.
            _sqlWindowsUsername = WindowsIdentity.GetCurrent().Name;
            sqlAuthenticationComboBox.SelectedIndex = 0;
            // The three items are added in the order whose indexes 0, 1 and 2 the other handlers
            // rely on; Key is the displayed name and Value the connection string template.
            connectionTypeComboBox.Items.Add(new KeyValuePair<string, string>(ReadConversionFile("Connection Types", "PVXStandard"), ReadConversionFile("Connection Strings", "PVXStandard")));
            connectionTypeComboBox.Items.Add(new KeyValuePair<string, string>(ReadConversionFile("Connection Types", "PVXClientServer"), ReadConversionFile("Connection Strings", "PVXClientServer")));
            connectionTypeComboBox.Items.Add(new KeyValuePair<string, string>(ReadConversionFile("Connection Types", "SQL"), ReadConversionFile("Connection Strings", "SQLWindowsAuthentication") + "\n" + ReadConversionFile("Connection Strings", "SQLSQLAuthentication")));
            // Setting the index raises the selection handler, which shows the matching login
            // panel.
            connectionTypeComboBox.SelectedIndex = connectionTypeIndex;
            spawnLocation = spawnLocation.TrimEnd(new char[] { '\\', ' ' });
            pvxDirectoryTextBox.Text = spawnLocation;
            reportPathTextBox.Text = spawnLocation;
            ShowPanel(_panelNumber);
        }

        /// <summary>
        /// While a worker runs the close is cancelled and turned into a stop request; the worker's
        /// cleanup calls Close again once it finishes, when this check passes.
        /// </summary>
        private void mainForm_FormClosing(object sender, FormClosingEventArgs e) {
            if (_workerThread != null) {
                _closeForm = true;
                _stopThread = true;
                e.Cancel = true;
                reportSearchButton.Enabled = false;
                cancelButton.Enabled = false;
            }
        }

        private void mainForm_FormClosed(object sender, FormClosedEventArgs e) {
            _report.Dispose();
        }
    }
}

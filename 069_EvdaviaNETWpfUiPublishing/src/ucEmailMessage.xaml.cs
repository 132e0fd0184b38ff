/*
 * Edits one email publishing message. The constructor loads an EmailMessage into the recipient,
 * subject, body, attachment and file-output fields, and the Email getter builds a new EmailMessage
 * from them. A preview toggle replaces each field's text with workbook cell values substituted in.
 * The text from before substitution is kept in each field's Tag, so it can be restored and Email
 * can still return it. A cell-reference menu item opens a range selector on the workbook and
 * inserts a CELLVALUE token into the textbox the menu was opened from. The recipient buttons fill
 * To, Cc and Bcc from a MAPI recipient picker.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using Evdavia.NET.Publishing;
using Workbook = Microsoft.Office.Interop.Excel.Workbook;
using RedemptionWrapperLibrary;
using Evdavia.NET.ExcelRangeSelector;

namespace Evdavia.NET.WpfUi.Publishing
{
    public partial class ucEmailMessage : UserControl
    {
        public delegate void CellRangeSelectorActivatedEventHandler();
        public delegate void CellRangeSelectorDeActivatedEventHandler();

        /// <summary>
        /// Copied into isEnabled on each EmailMessage the Email getter builds; the setter does not
        /// read it back from the incoming message.
        /// </summary>
        public bool EmailIsEnabled;
        /// <summary>
        /// Raised just before the range selector is shown; CellRangeSelectorDeActivated is raised
        /// by the selection handler after the token has been inserted.
        /// </summary>
        public event CellRangeSelectorActivatedEventHandler CellRangeSelectorActivated;
        public event CellRangeSelectorDeActivatedEventHandler CellRangeSelectorDeActivated;
        public ucRichTextWithToolbar rtwtBodyPublic => rtwtBody;

        /// <summary>
        /// The textbox whose context menu started the current cell-reference pick; the selection
        /// handler writes the token into it.
        /// </summary>
        private TextBox _rangeSelTextbox;
        private RangeSelector _rangeSel;
        /// <summary>
        /// Write-only. The workbook is passed by reference to the cell-value parser during preview
        /// and to the range selector.
        /// </summary>
        public Workbook ExcelBook
        {
            set => _ExcelBook = value;
        }
        private Workbook _ExcelBook;
        private IntPtr _FormHandle;

        private readonly ucFileOutput _ucFileOutput = new ucFileOutput();
        /// <summary>
        /// The latest body RTF: set from the incoming message, refreshed on every body text change,
        /// and written back to the body when the control loads.
        /// </summary>
        private String _rtfText = "";

        public ucEmailMessage(EmailMessage Message)
        {
            this.InitializeComponent();

            try
            {
                Name = Name;
                Email = Message;
                _ucFileOutput.HorizontalAlignment = HorizontalAlignment.Stretch;
                // _ucFileOutput already exists from its field initializer, so the Email assignment
                // above can fill it before it is placed in the grid.
                grdFileOutput.Children.Add(_ucFileOutput);
                Loaded += new RoutedEventHandler(ucEmailMessage_Loaded);

                // Each editable field gets its own menu, whose Cell Reference item carries that
                // field as its Tag.
                this.rtfTo.ContextMenu = GetContextMenu(rtfTo);
                this.rtfCC.ContextMenu = GetContextMenu(rtfCC);
                this.rtfBCC.ContextMenu = GetContextMenu(rtfBCC);
                this.rtfSubject.ContextMenu = GetContextMenu(rtfSubject);
                this._ucFileOutput.txtFileName.ContextMenu = GetContextMenu(this._ucFileOutput.txtFileName);

                // Keeps _rtfText current, so the Loaded handler writes back the latest body rather
                // than the one first passed in.
                this.rtwtBody.rtfMain.TextChanged += new System.EventHandler(this.rtfMain_TextChanged);

                btnPreview.Click += new RoutedEventHandler(btnPreview_Click);
                this.BtnTo.Content = LangResource.GetResValue("PUBLISHUI_EMAILMSG_TOBUTTON", "To...");
                this.BtnCC.Content = LangResource.GetResValue("PUBLISHUI_EMAILMSG_CCBUTTON", "Cc...");
                this.BtnBcc.Content = LangResource.GetResValue("PUBLISHUI_EMAILMSG_BCCBUTTON", "Bcc...");
                this.labSubject.Text = LangResource.GetResValue("PUBLISHUI_EMAILMSG_SUBJECT", "Subject:");
                btnPreview.Content = LangResource.GetResValue("PUBLISHUI_EMAILMSG_PREVIEWCELLREFERENCES", "Preview Cell References");
                btnPreview.ToolTip = LangResource.GetResValue("PUBLISHUI_EMAILMSG_TOOLTIP_PREVIEWCELLREFERENCES", "Preview Cell References");
            }
            catch (Exception ex)
            {
                modCommon.AppErrorHandler(ex);
            }
        }

        private void rtfMain_TextChanged(object sender, System.EventArgs e)
        {
            _rtfText = this.rtwtBody.rtfMain.Rtf;
        }

        /// <summary>
        /// While previewing, the getter reads each field's Tag, which holds the text saved before
        /// substitution, so the message keeps the cell tokens rather than the substituted values;
        /// otherwise it reads the live text. Attachments are read from the attachment box as XAML
        /// in both cases. If an exception occurs, the partly filled message is still returned.
        /// </summary>
        public Evdavia.NET.Publishing.EmailMessage Email
        {
            get
            {
                Evdavia.NET.Publishing.EmailMessage EM = new EmailMessage();
                try
                {
                    if (btnPreview.IsChecked.Value)
                    {
                        EM.To = (string)rtfTo.Tag;
                        EM.CC = (string)rtfCC.Tag;
                        EM.BCC = (string)rtfBCC.Tag;
                        EM.Subject = (string)rtfSubject.Tag;
                        EM.Body = (string)rtwtBody.rtfMain.Tag;
                        EM.Attachments = ConvertRichTextBoxContentsToString(rtfAttach);
                        EM.FileDetails = _ucFileOutput.FileOutputDetails;
                        // Puts back the file name saved before substitution over the one in the
                        // output details.
                        EM.FileDetails.FileName = (string)_ucFileOutput.txtFileName.Tag;
                    }
                    else
                    {
                        EM.To = rtfTo.Text;
                        EM.CC = rtfCC.Text;
                        EM.BCC = rtfBCC.Text;
                        EM.Subject = rtfSubject.Text;
                        EM.Body = rtwtBody.rtfMain.Rtf;
                        EM.Attachments = ConvertRichTextBoxContentsToString(rtfAttach);
                        EM.FileDetails = _ucFileOutput.FileOutputDetails;
                    }
                    EM.isEnabled = this.EmailIsEnabled;
                }
                catch (Exception ex)
                {
                    modCommon.AppErrorHandler(ex);
                }
                return EM;
            }
            set
            {
                try
                {
                    this.rtfTo.Text = value.To;
                    this.rtfCC.Text = value.CC;
                    this.rtfBCC.Text = value.BCC;
                    this.rtfSubject.Text = value.Subject;
                    // The body is held in _rtfText instead of being written to the body box; the
                    // Loaded handler applies it.
                    this._rtfText = value.Body;
                    // Attachments arrive as XAML, the same form that
                    // ConvertRichTextBoxContentsToString produces.
                    SetRTF(this.rtfAttach, value.Attachments);
                    _ucFileOutput.FileOutputDetails = value.FileDetails;
                }
                catch (Exception ex)
                {
                    modCommon.AppErrorHandler(ex);
                }
            }
        }

        /// <summary>
        /// Checking the toggle saves each field's text in its Tag, replaces the text with the
        /// parser's substituted text and locks the field. Unchecking restores the text from Tag and
        /// unlocks the field. Tag must be written before Text, or the original tokens would be lost
        /// and could not be restored.
        /// </summary>
        private void btnPreview_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (btnPreview.IsChecked.Value)
                {
                    Evdavia.NET.ExcelStringParser.Parser P = new Evdavia.NET.ExcelStringParser.Parser();
                    // The parser takes the workbook as a ref object, so it is boxed into a local
                    // first.
                    object Wb = _ExcelBook;
                    borderColour.Visibility = Visibility.Visible;
                    rtfTo.Tag = rtfTo.Text;
                    rtfTo.Text = P.SubStituteExcelValues(rtfTo.Text, ref Wb);
                    rtfTo.IsReadOnly = true;
                    BtnTo.IsEnabled = false;
                    rtfCC.Tag = rtfCC.Text;
                    rtfCC.Text = P.SubStituteExcelValues(rtfCC.Text, ref Wb);
                    rtfCC.IsReadOnly = true;
                    BtnCC.IsEnabled = false;
                    rtfBCC.Tag = rtfBCC.Text;
                    rtfBCC.Text = P.SubStituteExcelValues(rtfBCC.Text, ref Wb);
                    rtfBCC.IsReadOnly = true;
                    BtnBcc.IsEnabled = false;
                    rtfSubject.Tag = rtfSubject.Text;
                    rtfSubject.Text = P.SubStituteExcelValues(rtfSubject.Text, ref Wb);
                    rtfSubject.IsReadOnly = true;
                    rtwtBody.rtfMain.Tag = rtwtBody.rtfMain.Rtf;
                    rtwtBody.rtfMain.Rtf = P.SubStituteExcelValues(rtwtBody.rtfMain.Rtf, ref Wb);
                    rtwtBody.rtfMain.ReadOnly = true;
                    rtwtBody.mainToolBar.IsEnabled = false;
                    _ucFileOutput.txtFileName.Tag = _ucFileOutput.txtFileName.Text;
                    _ucFileOutput.txtFileName.Text = P.SubStituteExcelValues(_ucFileOutput.txtFileName.Text, ref Wb);
                    _ucFileOutput.txtFileName.IsReadOnly = true;
                    _ucFileOutput.cboFileFormat.IsEnabled = false;
                    _ucFileOutput.chkDistribute.IsEnabled = false;
                }
                else
                {
                    borderColour.Visibility = Visibility.Collapsed;
                    rtfTo.Text = (string)rtfTo.Tag;
                    rtfTo.IsReadOnly = false;
                    BtnTo.IsEnabled = true;
                    rtfCC.Text = (string)rtfCC.Tag;
                    rtfCC.IsReadOnly = false;
                    BtnCC.IsEnabled = true;
                    rtfBCC.Text = (string)rtfBCC.Tag;
                    rtfBCC.IsReadOnly = false;
                    BtnBcc.IsEnabled = true;
                    rtfSubject.Text = (string)rtfSubject.Tag;
                    rtfSubject.IsReadOnly = false;
                    rtwtBody.rtfMain.Rtf = (string)rtwtBody.rtfMain.Tag;
                    rtwtBody.rtfMain.ReadOnly = false;
                    rtwtBody.mainToolBar.IsEnabled = true;
                    _ucFileOutput.txtFileName.Text = (string)_ucFileOutput.txtFileName.Tag;
                    _ucFileOutput.txtFileName.IsReadOnly = false;
                    _ucFileOutput.cboFileFormat.IsEnabled = true;
                    // On restore, the distribute checkbox is not simply re-enabled; the
                    // file-output control recomputes whether it should be enabled.
                    _ucFileOutput.EnableDisableDistributionAsSeparateDocs();
                }
            }
            catch (Exception ex)
            {
                modCommon.AppErrorHandler(ex);
            }
        }

        /// <summary>
        /// Builds Cut, Copy and Paste items bound to the standard application commands, plus an
        /// Insert submenu. Its Cell Reference item stores the target textbox in Tag, so one click
        /// handler serves every field.
        /// </summary>
        private ContextMenu GetContextMenu(TextBox textbox)
        {
            var cm = new ContextMenu();
            var cut = new MenuItem();
            cut.Command = ApplicationCommands.Cut;
            cut.Header = LangResource.GetResValue("PUBLISHUI_EMAILMSG_CONTEXTMENU_CUT", "Cut");
            var copy = new MenuItem();
            copy.Command = ApplicationCommands.Copy;
            copy.Header = LangResource.GetResValue("PUBLISHUI_EMAILMSG_CONTEXTMENU_COPY", "Copy");
            var paste = new MenuItem();
            paste.Command = ApplicationCommands.Paste;
            paste.Header = LangResource.GetResValue("PUBLISHUI_EMAILMSG_CONTEXTMENU_PASTE", "Paste");
            var Insert = new MenuItem();
            Insert.Header = LangResource.GetResValue("PUBLISHUI_EMAILMSG_CONTEXTMENU_INSERT", "Insert");
            var CellRef = new MenuItem();
            CellRef.Header = LangResource.GetResValue("PUBLISHUI_EMAILMSG_CONTEXTMENU_CELLREF", "Cell Reference");
            CellRef.Click += new RoutedEventHandler(cellRef_Click);
            CellRef.Tag = textbox;
            Insert.Items.Add(CellRef);
            cm.Items.Add(cut);
            cm.Items.Add(copy);
            cm.Items.Add(paste);
            cm.Items.Add(new Separator());
            cm.Items.Add(Insert);
            return cm;
        }

        /// <summary>
        /// A new RangeSelector is created for each pick. The activation event is raised before
        /// UserSelectRange, so listeners run before the selector takes over.
        /// </summary>
        private void cellRef_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                TextBox TB = (TextBox)((MenuItem)sender).Tag;
                _rangeSelTextbox = TB;
                _rangeSel = new RangeSelector();
                _rangeSel.SelectionMade += new RangeSelector.SelectionMadeEventHandler(_rangeSel_SelectionMade);
                CellRangeSelectorActivated?.Invoke();
                _rangeSel.UserSelectRange(ref _ExcelBook);
            }
            catch (Exception ex)
            {
                modCommon.AppErrorHandler(ex);
            }
        }

        /// <summary>
        /// Example: SheetName Sheet1 and RangeName B4 insert [CELLVALUE(Sheet1!B4)]. The selector
        /// is then released, disposed and cleared before the deactivation event, so the next pick
        /// starts with a fresh one.
        /// </summary>
        private void _rangeSel_SelectionMade(string SheetName, string RangeName, string RangeFriendlyName)
        {
            try
            {
                this.InjectTextAtCursorLocation("[CELLVALUE(" + SheetName + "!" + RangeName + ")]");
                _rangeSel.ReleaseForm();
                _rangeSel.Dispose();
                _rangeSel = null;
                CellRangeSelectorDeActivated?.Invoke();
            }
            catch (Exception ex)
            {
                modCommon.AppErrorHandler(ex);
            }
        }

        private void InjectTextAtCursorLocation(string value)
        {
            // Assigning SelectedText replaces the current selection, or inserts at the caret when
            // nothing is selected.
            this._rangeSelTextbox.SelectedText = value;
        }

        private void ucEmailMessage_Loaded(object sender, RoutedEventArgs e)
        {
            // Reset the body text as the RTF assigned at new ucEmailMessage is not coming through.
            if(!btnPreview.IsChecked.Value)
            {
                // Skipped when nothing has been stored, so the body box is left as it is.
                if (!string.IsNullOrEmpty(_rtfText))
                {
                    this.rtwtBody.rtfMain.Rtf = _rtfText;
                }
            }
        }

        public void SetRTF(RichTextBox rtb, string text)
        {
            // Null or empty text leaves the box unchanged. The XAML is loaded into the current
            // selection instead of replacing the whole document.
            if (!(text == null) && text.Length > 0)
            {
                // UTF-8, the encoding of the XAML that ConvertRichTextBoxContentsToString stores, so
                // non-ASCII attachment text round-trips.
                MemoryStream stream = new MemoryStream(System.Text.Encoding.UTF8.GetBytes(text));
                rtb.Selection.Load(stream, DataFormats.Xaml);
            }
        }

        /// <summary>
        /// Serialises the whole document, from start to end, as XAML text; SetRTF reads the same
        /// form back.
        /// </summary>
        private string ConvertRichTextBoxContentsToString(RichTextBox rtb)
        {
            TextRange textRange = new TextRange(
            // TextPointer to the start of content in the RichTextBox.
            rtb.Document.ContentStart,
            // TextPointer to the end of content in the RichTextBox.
               rtb.Document.ContentEnd

            );
            MemoryStream ms = new MemoryStream();
            textRange.Save(ms, DataFormats.Xaml);
            // TextRange.Save writes the XAML as UTF-8; SetRTF encodes it the same way to read it back.
            return System.Text.Encoding.UTF8.GetString(ms.ToArray());
        }

        private void AddOutlookRecipientsFromRedemption(TextBox targetTXT)
        {
            var rw = new RedemptionWrapper();
            //Redemption Outlook recepeint selector form will not display if the owning window is modal.
            List<string> redoen = rw.GetMapiRecipients(_FormHandle, "");
            targetTXT.Text = string.Empty;
            foreach (string add in redoen)
            {
                targetTXT.Text = targetTXT.Text + add.Split(';')[0];
                targetTXT.Text = targetTXT.Text + "; ";
            }
            targetTXT.Text = targetTXT.Text.TrimEnd(new char[] { ' ', ';' });
        }

        void addOutlookRecepientToList(TextBox targetTXT)
        {
            AddOutlookRecipientsFromRedemption(targetTXT);
        }

        /// <summary>
        /// Exceptions from the recipient picker go to the common error handler, as they do in the
        /// Cc and Bcc handlers.
        /// </summary>
        private void BtnTo_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                addOutlookRecepientToList(this.rtfTo);
            }
            catch (Exception ex)
            {
                modCommon.AppErrorHandler(ex);
            }
        }

        private void BtnCC_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                addOutlookRecepientToList(this.rtfCC);
            }
            catch (Exception ex)
            {
                modCommon.AppErrorHandler(ex);
            }
        }

        private void BtnBcc_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                addOutlookRecepientToList(this.rtfBCC);
            }
            catch (Exception ex)
            {
                modCommon.AppErrorHandler(ex);
            }
        }
    }
}

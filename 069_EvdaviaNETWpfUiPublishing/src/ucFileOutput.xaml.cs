/*
 * Lets the user pick an output file name, a file format, how formulas are handled and whether each
 * worksheet becomes a separate document, and converts those choices to and from a FileOutput. The
 * constructor fills both combo boxes and sets the defaults. FileOutputDetails reads the controls
 * into a new FileOutput, or pushes a stored one back into them. The selection handlers and the
 * checkbox click keep the controls consistent: each format change enables, disables or forces
 * options, and EnableDisableDistributionAsSeparateDocs sets the distribute box from the
 * static-values box and the current format.
 */
using System.Collections;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media.Animation;
using Evdavia.NET.Publishing.Interfaces;
using Evdavia.NET.Publishing;

namespace Evdavia.NET.WpfUi.Publishing
{
    public partial class ucFileOutput : UserControl
    {
        public ucFileOutput()
        {
            InitializeComponent();

            #region Populate the cboFileFormat with options
            // Each item's fileFormat is its SelectedValue, so the selection is set and compared by
            // eFileFormat value; the default selected below is Excel2007.
            cboFileFormat.SelectedValuePath = "fileFormat";
            ArrayList aryFileFormat = new ArrayList();
            aryFileFormat.Add(new eFileFormatInfo(eFileFormat.Excel2007));
            aryFileFormat.Add(new eFileFormatInfo(eFileFormat.Excel2003));
            aryFileFormat.Add(new eFileFormatInfo(eFileFormat.PDF));
            aryFileFormat.Add(new eFileFormatInfo(eFileFormat.CSV));
            cboFileFormat.ItemsSource = aryFileFormat;
            cboFileFormat.SelectedValue = (new eFileFormatInfo(eFileFormat.Excel2007)).fileFormat;
            #endregion
            #region Populate the cboFileFormulas with options
            // Same scheme as the format list: items expose fileFormulas, and the default is
            // ConvertAllFormulasToStatic.
            cboFileFormulas.SelectedValuePath = "fileFormulas";
            ArrayList aryFileFormulas = new ArrayList();
            aryFileFormulas.Add(new eFileFormulasInfo(eFileFormulas.ConvertAllFormulasToStatic));
            aryFileFormulas.Add(new eFileFormulasInfo(eFileFormulas.KeepAllFormulas));
            cboFileFormulas.ItemsSource = aryFileFormulas;
            cboFileFormulas.SelectedValue = (new eFileFormulasInfo(eFileFormulas.ConvertAllFormulasToStatic)).fileFormulas;
            #endregion
            #region Populate the text for all ui controls
            chkDistribute.IsChecked = false;
            lblFilename.Text =  LangResource.GetResValue("PUBLISHUI_FILEOUTPUT_FILENAME", "File name:");
            lblFileFormat.Text = LangResource.GetResValue("PUBLISHUI_FILEOUTPUT_FILEFORMAT", "Format:");
            chkDistribute.Content = LangResource.GetResValue("PUBLISHUI_FILEOUTPUT_DISTRIBUTESEPARATESHEETS", "Distribute each worksheet as separate documents");
            lblFileFormulas.Text = LangResource.GetResValue("PUBLISHUI_FILEOUTPUT_FILEFORMULAS", "Options:");
            // Starts checked to match the default formulas choice set above.
            chkConvertEachWorkbookStaticValues.IsChecked = true;
            #endregion
        }

        public FileOutput FileOutputDetails
        {
            // Builds a new FileOutput on each read, so changing the returned object does not
            // change the controls; Format is the selected item itself and is null when nothing is
            // selected.
            get
            {
                FileOutput fileOutputTemp = new FileOutput();
                fileOutputTemp.FileName = txtFileName.Text;
                fileOutputTemp.Format = (eFileFormatInfo)cboFileFormat.SelectedItem;
                // IsChecked is a nullable bool, so an indeterminate box counts as false.
                fileOutputTemp.DistributeSeparateDocs = (chkDistribute.IsChecked == true) ? true : false;
                // Formulas are taken from the checkbox, not from cboFileFormulas.
                fileOutputTemp.Formulas = (chkConvertEachWorkbookStaticValues.IsChecked == true) ? new eFileFormulasInfo(eFileFormulas.ConvertAllFormulasToStatic) : new eFileFormulasInfo(eFileFormulas.KeepAllFormulas);
                return fileOutputTemp;
            }
            set
            {
                // value must not be null, since it is dereferenced here without a check.
                this.txtFileName.Text = value.FileName;
                // A null Format leaves the current format selection and all enable states
                // untouched. A stored format that the list does not offer (e.g. Access) is added
                // to it, so it is selected and read back.
                if (value.Format != null) this.cboFileFormat.SelectedValue = value.Format.fileFormat;
                // The cast relies on the constructor having set ItemsSource to an ArrayList, which
                // raises no change notifications, so Refresh is needed before the combo can show
                // and select the added item.
                if (value.Format != null && this.cboFileFormat.SelectedItem == null)
                {
                    ((ArrayList)this.cboFileFormat.ItemsSource).Add(new eFileFormatInfo(value.Format.fileFormat));
                    this.cboFileFormat.Items.Refresh();
                    this.cboFileFormat.SelectedValue = value.Format.fileFormat;
                }
                if (value.Format != null)
                {
                    this.chkDistribute.IsChecked = value.DistributeSeparateDocs;
                    // These formats lock the distribute, formulas and static-values controls; this
                    // setter does not re-enable them for other formats.
                    if (value.Format.fileFormat == eFileFormat.CSV ||
                        value.Format.fileFormat == eFileFormat.Access2003 ||
                        value.Format.fileFormat == eFileFormat.Access2007)
                    {
                        chkDistribute.IsEnabled = false;
                        cboFileFormulas.IsEnabled = false;
                        chkConvertEachWorkbookStaticValues.IsEnabled = false;
                    }

                }
                if (value.Formulas != null)
                {
                    this.cboFileFormulas.SelectedValue = value.Formulas.fileFormulas;
                    // Any formulas value other than the two named ones also unchecks the
                    // static-values box.
                    switch (value.Formulas.fileFormulas)
                    {
                        case eFileFormulas.KeepAllFormulas:
                            this.chkConvertEachWorkbookStaticValues.IsChecked = false;
                            break;
                        case eFileFormulas.ConvertAllFormulasToStatic:
                            this.chkConvertEachWorkbookStaticValues.IsChecked = true;
                            break;
                        default:
                            this.chkConvertEachWorkbookStaticValues.IsChecked = false;
                            break;
                    }
                    // Runs after DistributeSeparateDocs is applied, so it can override it:
                    // KeepAllFormulas leaves distribute unchecked and disabled, and CSV with
                    // static values leaves it checked and disabled.
                    EnableDisableDistributionAsSeparateDocs();
                }
            }
        }

        /// <summary>
        /// Separate documents need static values, so an unchecked static-values box clears and
        /// locks chkDistribute. A checked or indeterminate box (neither is false) forces
        /// distribution on and locked for CSV, and unlocks it for other formats without changing
        /// its check state. The format is read through FileOutputDetails, which builds a whole
        /// FileOutput to get it.
        /// </summary>
        internal void EnableDisableDistributionAsSeparateDocs()
        {
            if (chkConvertEachWorkbookStaticValues.IsChecked == false)
            {
                chkDistribute.IsChecked = false;
                chkDistribute.IsEnabled = false;
            }
            else
            {
                if (FileOutputDetails.Format.fileFormat == eFileFormat.CSV)
                {
                    chkDistribute.IsEnabled = false;
                    chkDistribute.IsChecked = true;
                }
                else chkDistribute.IsEnabled = true;
            }
        }

        private void cboFileFormulas_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Skips changes that leave nothing selected; the recomputation reads the static-values
            // checkbox, not this combo.
            if (cboFileFormulas.SelectedValue != null)
                EnableDisableDistributionAsSeparateDocs();
        }

        private void cboFileFormat_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // CSV and both Access formats lock formulas to static and force distribution on.
            // Excel2007 unlocks every option. Any other format, such as Excel2003 or PDF, locks
            // formulas to static but lets distribution be chosen. Both unlocked cases reset
            // distribution to unchecked.
            if (cboFileFormat.SelectedValue != null)
            {
                if ((eFileFormat)cboFileFormat.SelectedValue == eFileFormat.CSV ||
                    (eFileFormat)cboFileFormat.SelectedValue == eFileFormat.Access2003 ||
                    (eFileFormat)cboFileFormat.SelectedValue == eFileFormat.Access2007)
                {
                    cboFileFormulas.IsEnabled = false;
                    chkConvertEachWorkbookStaticValues.IsEnabled = false;
                    cboFileFormulas.SelectedValue = (new eFileFormulasInfo(eFileFormulas.ConvertAllFormulasToStatic)).fileFormulas;
                    chkConvertEachWorkbookStaticValues.IsChecked = true;
                    chkDistribute.IsChecked = true;
                    chkDistribute.IsEnabled = false;
                }
                else if ((eFileFormat)cboFileFormat.SelectedValue == eFileFormat.Excel2007)
                {
                    cboFileFormulas.IsEnabled = true;
                    chkConvertEachWorkbookStaticValues.IsEnabled = true;
                    chkDistribute.IsEnabled = true;
                    chkDistribute.IsChecked = false;
                }
                else
                {
                    cboFileFormulas.IsEnabled = false;
                    chkConvertEachWorkbookStaticValues.IsEnabled = false;
                    cboFileFormulas.SelectedValue = (new eFileFormulasInfo(eFileFormulas.ConvertAllFormulasToStatic)).fileFormulas;
                    chkConvertEachWorkbookStaticValues.IsChecked = true;
                    chkDistribute.IsEnabled = true;
                    chkDistribute.IsChecked = false;
                }
            }
        }

        private void chkConvertEachWorkbookStaticValues_Click(object sender, RoutedEventArgs e)
        {
            EnableDisableDistributionAsSeparateDocs();
        }

        /// <summary>
        /// Holds the tooltip that is open or was last shown; keeping it lets the next enter check
        /// IsClosed.
        /// </summary>
        ucBalloonToolTip balloonToolTip = null;

        private void Image_MouseEnter(object sender, MouseEventArgs e)
        {
            // A new tooltip is made only when none exists or the last one closed; an open one has
            // its timer reset instead.
            if (balloonToolTip == null || balloonToolTip.IsClosed)
            {
                // Moves the mouse point back to the image's top-left on screen, then to its right
                // edge at half height; e.g. mouse at (5,3) in a 16x16 image whose top-left is at
                // screen (100,200) gives (105,203), which becomes (116,208).
                Point ptRelitive = e.GetPosition(imgHelp);
                Point pt = imgHelp.PointToScreen(ptRelitive);
                pt.X -= ptRelitive.X;
                pt.X += imgHelp.ActualWidth;
                pt.Y -= ptRelitive.Y;
                pt.Y += imgHelp.ActualHeight / 2;
                balloonToolTip = new ucBalloonToolTip(pt, imgHelp);
                balloonToolTip.Show();
            }
            else
                balloonToolTip.ResetTimer();
        }

        private void Image_MouseLeave(object sender, MouseEventArgs e)
        {
            if (balloonToolTip != null)
                balloonToolTip.Close();
        }
    }
}

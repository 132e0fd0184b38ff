/*
 * Combines a folder path, typed or picked in a folder browser dialog, with an embedded
 * ucFileOutput to edit one DirectoryFileSaveDirective. Directive reads the folder text, the
 * child's FileOutputDetails and FileSaveIsEnabled into a new directive, and writes a stored
 * directive's location and file details back into the controls.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Media;
using System.Windows.Media.Animation;
using Evdavia.NET.Publishing;

namespace Evdavia.NET.WpfUi.Publishing
{
    public partial class ucFileSaveDirective : UserControl
    {
        /// <summary>
        /// Copied into isEnabled on each read of Directive; the Directive setter does not set it.
        /// </summary>
        public bool FileSaveIsEnabled;

        //Sub controls
        private ucFileOutput _ucFileOutput = new ucFileOutput();

        public ucFileSaveDirective(DirectoryFileSaveDirective DirectoryDirective)
        {
            // InitializeComponent must run first because the Directive setter writes txtFolder;
            // the child already exists from its field initializer, so it is filled before it is
            // added to grdFileOutput.
            InitializeComponent();
            Directive = DirectoryDirective;
            _ucFileOutput.HorizontalAlignment = HorizontalAlignment.Stretch;
            _ucFileOutput.Margin = new Thickness(-1, 0, 0, 0);
            this.grdFileOutput.Children.Add(_ucFileOutput);
            #region Populate the text for all ui controls
            lblFolder.Text = LangResource.GetResValue("PUBLISHUI_FILESAVE_FOLDER", "Folder:");
            this.btnBrowse.Content = LangResource.GetResValue("PUBLISHUI_FILESAVE_BROWSE", "Browse...");
            #endregion
        }

        public DirectoryFileSaveDirective Directive
        {
            get
            {
                DirectoryFileSaveDirective directoryDirectiveTemp = new DirectoryFileSaveDirective();
                directoryDirectiveTemp.Location = txtFolder.Text;
                directoryDirectiveTemp.FileDetails = _ucFileOutput.FileOutputDetails;
                directoryDirectiveTemp.isEnabled = FileSaveIsEnabled;
                return directoryDirectiveTemp;
            }
            set
            {
                
                txtFolder.Text = value.Location;
                // value and its FileDetails must not be null, because the child's setter
                // dereferences FileDetails.
                _ucFileOutput.FileOutputDetails = value.FileDetails;
            }
        }

        private void btnBrowse_Click(object sender, RoutedEventArgs e)
        {
            System.Windows.Forms.FolderBrowserDialog fbd = new System.Windows.Forms.FolderBrowserDialog();
            // Only an OK result updates the folder; cancelling keeps the current text.
            if (fbd.ShowDialog() == System.Windows.Forms.DialogResult.OK && fbd.SelectedPath != null)
                txtFolder.Text = fbd.SelectedPath;
        }
    }
}

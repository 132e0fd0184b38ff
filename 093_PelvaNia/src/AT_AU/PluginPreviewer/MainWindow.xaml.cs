/*
 * A WPF window that loads product information from a chosen plugin DLL through
 * PluginManager.UpdatePluginInfoCache and shows it, with the first available software update, in
 * labels, lists and a rich text box. Picking a file or editing the path enables Preview. A
 * non-null result enables the close-products button, which reloads the same path and hands the
 * product's executables to ClientManager. Each handler builds its own PluginManager, so clicks
 * share no state beyond the controls. Both loading handlers show the wait cursor while they work.
 */
namespace PelvaNia.AT_AU.PluginPreviewer
{
    using PelvaNia.AT_AU.Util;
    using System;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.IO;
    using System.Text;
    using System.Windows;
    using System.Windows.Input;
    using Microsoft.Win32;

    /// <summary>
    /// Interaction logic for MainWindow.xaml
    /// </summary>
    public partial class MainWindow : Window
    {
        public MainWindow()
        {
            InitializeComponent();
        }

        private void btnPreview_Click(object sender, RoutedEventArgs e)
        {
            PluginManager pm = new PluginManager("");
            ManagedProductInfo mpInfo = new ManagedProductInfo();
            List<SoftwareUpdate> swUpdate = new List<SoftwareUpdate>();

            // Clears the labels and the description first, so a null result or an empty update
            // list does not leave values from the previous preview on screen.
            lblProductID.Content = lblProductLine.Content = lblVersionId.Content = lblSerialNumber.Content
                = lblClientId.Content = lblLocale.Content = lblDisplayName.Content = lblExpiryGap.Content = lblIsNotifyOnly.Content = lblIsInstalled.Content =
                    lblFileLen.Content = lblFileName.Content = lblFutureID.Content = lblUpdateTypeId.Content = lblExpiryDate.Content = lblExpiryStatus.Content = lblLaunchParm.Content = richTextBox1.Selection.Text = string.Empty;

            this.Cursor = Cursors.Wait;

            PluginManager pluginMgr = new PluginManager("");
            // The DLL path comes straight from the text box. A null result skips all display and
            // is reported in the product ID label.
            mpInfo = pluginMgr.UpdatePluginInfoCache(txtDllDir.Text);

            if (mpInfo != null)
            {
                // mpInfo is passed by ref, so CheckForUpdates can change or replace it before the
                // labels below read it. This call uses pm, the first manager, not pluginMgr.
                swUpdate = pm.updateManager.CheckForUpdates(ref mpInfo);

                lblProductID.Content = mpInfo.ProductId;
                lblProductLine.Content = mpInfo.ProductLineName;
                lblVersionId.Content = mpInfo.VersionId;
                lblSerialNumber.Content = mpInfo.SerialNumber;
                lblClientId.Content = mpInfo.ClientId;
                lblLocale.Content = mpInfo.Locale;
                lblDisplayName.Content = mpInfo.DisplayName;
                lblExpiryGap.Content = mpInfo.ExpiryGap;
                lblIsNotifyOnly.Content = mpInfo.IsNotifyOnly;
                lblIsInstalled.Content = mpInfo.IsInstalled;

                listView1.Items.Clear();
                for (int k = 0; k < mpInfo.Executables.GetLength(0); k++) listView1.Items.Add(mpInfo.Executables[k]);

                listView2.Items.Clear();
                // Each attribute is shown as one line in the form "key - value". For example, Key
                // "Region" with Value "EU" becomes "Region - EU".
                for (int k = 0; k < mpInfo.Attributes.GetLength(0); k++)
                {
                    PelvaNia.AT_AU.Util.Attribute a = mpInfo.Attributes[k];
                    listView2.Items.Add(string.Format("{0} - {1}", a.Key, a.Value));
                }
                lblExpiryDate.Content = mpInfo.ExpiryDate;
                lblExpiryStatus.Content = mpInfo.ExpiryStatus;

                // Only the first update in the list is displayed. A null or empty list leaves the
                // update labels blank from the reset above.
                if (swUpdate != null && swUpdate.Count != 0)
                {
                    lblFileLen.Content = swUpdate[0].FileLength;
                    lblFileName.Content = swUpdate[0].FileName;
                    lblFutureID.Content = swUpdate[0].VersionId;
                    lblUpdateTypeId.Content = swUpdate[0].UpdateTypeId;

                    try
                    {
                        // The description is turned into bytes with the system default code page
                        // and loaded as RTF into the current selection. Any failure in this step
                        // replaces the selection with a fixed message.
                        MemoryStream stream = new MemoryStream(Encoding.Default.GetBytes((swUpdate[0].Description)));
                        richTextBox1.Selection.Load(stream, DataFormats.Rtf);
                    }
                    catch
                    {
                        richTextBox1.Selection.Text = "Malformed XML Data Stream";
                    }
                }

                lblLaunchParm.Content = mpInfo.LaunchParms;

                lbllinkBusCare.Text = mpInfo.linkBusCare;
                lbllinkProdDetail.Text = mpInfo.linkProdDetail;

                // Enabled only after product info is non-null, since closing products needs its
                // product ID and executable list.
                btnCloseProducts.IsEnabled = true;
            }
            else
                lblProductID.Content = "ProductInfo returned NULL";

            this.Cursor = Cursors.Arrow;
        }

        private void btnClose_Click(object sender, RoutedEventArgs e) => Close();

        private void btnFileFind_Click(object sender, RoutedEventArgs e)
        {
            Microsoft.Win32.OpenFileDialog openFileDlg = new OpenFileDialog();
            openFileDlg.Filter = "DLL documents (.dll)|*.dll";
            bool? result = openFileDlg.ShowDialog();
            // A cancelled dialog returns false or null, leaving the path and the Preview button as
            // they were.
            if (result == true)
            {
                txtDllDir.Text = openFileDlg.FileName;
                btnPreview.IsEnabled = true;
            }
        }

        private void txtDllDir_TextChanged(object sender, System.Windows.Controls.TextChangedEventArgs e)
        {
            // Any edit to the path, including clearing it, enables Preview. The path is not
            // checked until the click.
            btnPreview.IsEnabled = true;
        }

        private void btnCloseProducts_Click(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;

            PluginManager pluginMgr = new PluginManager("");
            // Reloads product info from the current path rather than reusing the preview's result,
            // so it acts on whatever path the box now holds.
            ManagedProductInfo mpInfo = pluginMgr.UpdatePluginInfoCache(txtDllDir.Text);

            if (mpInfo != null)
            {
                ClientManager cm = new ClientManager();
                cm.CleanUpRunningProcesses(mpInfo.ProductId, mpInfo.Executables);
            }
            else
                lblProductID.Content = "ProductInfo returned NULL";

            this.Cursor = Cursors.Arrow;
        }

        private void ConnectionTest_Click(object sender, RoutedEventArgs e)
        {
            // Opens a fixed address through the shell's default handler, so the test result is
            // whatever that page shows.
            Process.Start("https://update.vendor.example/au/ok");
        }
    }
}

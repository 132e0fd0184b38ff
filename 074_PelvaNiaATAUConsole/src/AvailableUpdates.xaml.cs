/*
 * Hosts the available-updates grid and relays its events into this control's buttons, status
 * texts, overlays and cursor. The constructor wires those events, so from then on the grid drives
 * what is shown. Refresh, download-only and download-and-install each wrap one grid call between
 * UpdateTimeStamps(true) and UpdateTimeStamps(false), which switch between the wait cursor with
 * "Updating" text and the arrow cursor. After a download call returns normally, a message box
 * names the download directory. Links are opened through Process.Start.
 */
using System;
using System.Security.Principal;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media.Animation;
using System.Windows.Navigation;
using DevExpress.Xpf.Core;
using DevExpress.Xpf.Grid;
using PelvaNia.AT_AU.Util;
using PelvaNia.AT_AU.Util.Resources;

namespace PelvaNia.AT_AU.Console
{
    public partial class AvailableUpdates : UserControl
    {
        /// <summary>
        /// Raised when the control changes its cursor, so a hosting window can mirror it; the
        /// grid's cursor requests are forwarded through here as well.
        /// </summary>
        public event EventHandler<Util.EventArgs<Cursor>> SetCursor;
        public virtual void OnSetCursor(Cursor value)
        {
            // With no subscriber, the control's own Cursor is left unchanged too, so cursor
            // changes only take effect once a host has attached a handler.
            if (SetCursor != null)
            {
                Cursor = value;
                SetCursor(this, new Util.EventArgs<Cursor>(value));
            }
        }

        public AvailableUpdates(object parent)
        {
            InitializeComponent();

            OnSetCursor(Cursors.Wait);

            UpdateTimeStamps(true);

            DataContext = this;

            // Only members of the local Administrators role keep the download-and-install button.
            // Hidden, unlike Collapsed, keeps its space in the layout, so the other buttons do not
            // shift.
            WindowsPrincipal user = new WindowsPrincipal(WindowsIdentity.GetCurrent());
            if (!user.IsInRole(WindowsBuiltInRole.Administrator))
                butDownLoadnInstall.Visibility = Visibility.Hidden;

            // The updating overlay stays up until the grid raises SetUpdatingUpdatesVisibility to
            // change it.
            updatingUpdates.Visibility = Visibility.Visible;

            // From here on the grid, not this control, decides which overlays, button states,
            // refresh figures and cursor are shown.
            gridManageUpdates.SetNoUpdatesAvailVisibility += gridManageUpdates_SetNoUpdatesAvailVisibility;
            gridManageUpdates.SetUpdatingUpdatesVisibility += gridManageUpdates_SetUpdatingUpdatesVisibility;
            gridManageUpdates.SetCursor += gridManageUpdates_SetCursor;
            gridManageUpdates.SetRefreshData += gridManageUpdates_SetRefreshData;
            gridManageUpdates.SetDownLoadnInstallEnabled += gridManageUpdates_SetDownLoadnInstallEnabled;
            gridManageUpdates.SetDownloadOnlyEnabled += gridManageUpdates_SetDownloadOnlyEnabled;
            gridManageUpdates.SetRefreshBtnEnabled += gridManageUpdates_SetRefreshBtnEnabled;
        }

        private void gridManageUpdates_SetDownloadOnlyEnabled(object sender, Util.EventArgs<bool> e)
        {
            btnDownloadOnly.IsEnabled = e.Value;
        }

        private void gridManageUpdates_SetDownLoadnInstallEnabled(object sender, Util.EventArgs<bool> e)
        {
            butDownLoadnInstall.IsEnabled = e.Value;
        }

        private void gridManageUpdates_SetRefreshBtnEnabled(object sender, Util.EventArgs<bool> e)
        {
            butRefresh.IsEnabled = e.Value;
        }

        private void gridManageUpdates_SetRefreshData(object sender, Util.EventArgs<int, DateTime> e)
        {
            // e.Value is a millisecond count turned into seconds, so 2500 becomes "2.5", with the
            // decimal separator taken from the current culture. e.Value2 is shown as the last
            // refresh time.
            txtRefreshTime.Text = string.Format(Localization.GetString("RefreshTimeFormat"), Convert.ToString(e.Value / 1000.0));
            txtLastRefresh.Text = e.Value2.ToString();
        }

        private void gridManageUpdates_SetCursor(object sender, Util.EventArgs<Cursor> e)
        {
            OnSetCursor(e.Value);
        }

        private void gridManageUpdates_SetUpdatingUpdatesVisibility(object sender, Util.EventArgs<Visibility> e)
        {
            updatingUpdates.Visibility = e.Value;
        }

        private void gridManageUpdates_SetNoUpdatesAvailVisibility(object sender, Util.EventArgs<Visibility> e)
        {
            noupdatesavailable.Visibility = e.Value;
        }

        private static void Hyperlink_RequestNavigate(object sender, RequestNavigateEventArgs e)
        {
            // Empty URIs are ignored; any other URI string is passed to Process.Start.
            if (!string.IsNullOrEmpty(e.Uri.ToString()))
                System.Diagnostics.Process.Start(e.Uri.ToString());
        }

        private static MessageBoxResult MyMessageBox(string messageid, MessageBoxButton button = MessageBoxButton.OK, MessageBoxImage image = MessageBoxImage.Asterisk)
        {
            return DXMessageBox.Show(
                Localization.GetString(messageid),
                Localization.GetString("SageAdvisorUpdate"),
                button,
                image);
        }

        private static void LaunchVersionOne()
        {
            // The target comes from localized resources, so an empty entry for a language leaves
            // the link inert.
            string link = Localization.GetString("VersionOneLink");
            if (!string.IsNullOrEmpty(link))
                System.Diagnostics.Process.Start(link);
        }

        private void BtnRefresh_Click(object sender, RoutedEventArgs e)
        {
            RefreshGrid();
        }

        public void RefreshGrid()
        {
            // The finally restores the arrow cursor even when CheckForUpdates throws; the
            // exception still propagates to the caller.
            try
            {
                UpdateTimeStamps(true);
                gridManageUpdates.CheckForUpdates();
            }
            finally
            {
                UpdateTimeStamps(false);
            }
        }
        private void BtnDownLoadnInstall_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                UpdateTimeStamps(true);
                // The progress bar is reset to a 0 to 100 range before the grid reports progress
                // into it.
                progressBarEdit.Value = 0;
                progressBarEdit.Minimum = 0;
                progressBarEdit.Maximum = 100;
                gridManageUpdates.DownLoadnInstallUpdates(progressBarEdit);
            }
            finally
            {
                UpdateTimeStamps(false);
            }
            // Reached only if the grid call returned normally; an exception leaves through the
            // finally and skips this message.
            DXMessageBox.Show(string.Format(Localization.GetString("MsgDownloadAndInstall"), ClientManager.SAUEnvironment.download.directory),
            Localization.GetString("SageAdvisorUpdate"),
            MessageBoxButton.OK,
            MessageBoxImage.Information
            );
        }
        private void BtnDownloadOnly_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Same sequence as download-and-install, except that the grid is asked only to
                // download.
                UpdateTimeStamps(true);
                progressBarEdit.Value = 0;
                progressBarEdit.Minimum = 0;
                progressBarEdit.Maximum = 100;
                gridManageUpdates.DownLoadUpdates(progressBarEdit);
            }
            finally
            {
                UpdateTimeStamps(false);
            }
            DXMessageBox.Show(string.Format(Localization.GetString("MsgDownloadOnly"), ClientManager.SAUEnvironment.download.directory),
            Localization.GetString("SageAdvisorUpdate"),
            MessageBoxButton.OK,
            MessageBoxImage.Information
            );
        }
        private void UpdateTimeStamps(bool updating = false)
        {
            if (updating)
            {
                OnSetCursor(Cursors.Wait);
                txtLastRefresh.Text = txtRefreshTime.Text = Localization.GetString("Updating");
                // Pumps the dispatcher queue so the wait cursor and "Updating" text are rendered
                // before the caller's grid work occupies the UI thread.
                DevExpress.Xpf.Core.DispatcherHelper.DoEvents();
            }
            else
                OnSetCursor(Cursors.Arrow);
        }

        private void VersionOne_RequestNavigate(object sender, RequestNavigateEventArgs e)
        {
            LaunchVersionOne();
        }

        private void VersionOneImage_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            LaunchVersionOne();
        }

        private void ButDownLoadnInstall_MouseEnter(object sender, MouseEventArgs e)
        {
            // The popup opens only while the button is disabled, and it closes on leave in every
            // case.
            if (butDownLoadnInstall.IsEnabled == false)
                PopUp1.IsOpen = true;
        }

        private void ButDownLoadnInstall_MouseLeave(object sender, MouseEventArgs e)
        {
            PopUp1.IsOpen = false;
        }

        private void UserControl_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            // Gives the first column whatever width the two button columns leave. For example, an
            // 800 wide control with 150 and 120 columns leaves 530. A negative result makes
            // GridLength throw, so the width is kept at zero or more.
            GridSize.Width = new GridLength(Math.Max(0, e.NewSize.Width - ColDownAndInstall.ActualWidth - ColDownOnly.ActualWidth));
        }
    }
}

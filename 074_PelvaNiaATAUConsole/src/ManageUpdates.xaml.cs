using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Navigation;
using DevExpress.Xpf.Editors;
using NLog;
using PelvaNia.AT_AU.Util;
using PelvaNia.AT_AU.Util.Resources;

namespace PelvaNia.AT_AU.Console
{
    /// <summary>
    /// The available-updates grid: one row per update found for the products of the plug-in
    /// inventory. The stored inventory is shown on load; CheckForUpdates rescans and asks the update
    /// service again. The selected rows are downloaded (and installed) through ClientManager, each
    /// attempt goes into the history and the notification lists are mailed. The hosting page follows
    /// the state through the events.
    /// </summary>
    public partial class ManageUpdates : UserControl
    {
        private static readonly Logger logger = LogManager.GetCurrentClassLogger();
        private const int DOWNLOADEDLIST = 2;
        private const int INSTALLEDLIST = 3;

        public event EventHandler<EventArgs<Visibility>> SetNoUpdatesAvailVisibility;
        public event EventHandler<EventArgs<Visibility>> SetUpdatingUpdatesVisibility;
        public event EventHandler<EventArgs<Cursor>> SetCursor;
        public event EventHandler<EventArgs<int, DateTime>> SetRefreshData;
        public event EventHandler<EventArgs<bool>> SetDownLoadnInstallEnabled;
        public event EventHandler<EventArgs<bool>> SetDownloadOnlyEnabled;
        public event EventHandler<EventArgs<bool>> SetRefreshBtnEnabled;
        /// <summary>Raised by a row's Business Care link: the window shows the support-plan page.</summary>
        public event EventHandler JumpToBusinessCare;

        private readonly PluginManager pluginmanager = new PluginManager("");
        private readonly MailManager mailmanager = new MailManager();
        private BindingList<BindingProduct> products = new BindingList<BindingProduct>();

        public ManageUpdates()
        {
            InitializeComponent();
            gridUpdates.ItemsSource = products;
            pluginmanager.RefreshInventoryComplete += (s, e) => ShowProducts();
            Loaded += (s, e) => pluginmanager.RefreshInventory();
        }

        private void Raise<T>(EventHandler<EventArgs<T>> handler, T value)
        {
            if (handler != null)
                handler(this, new EventArgs<T>(value));
        }

        /// <summary>Rescans the plug-ins and checks each product for updates; the grid follows.</summary>
        public void CheckForUpdates()
        {
            Raise(SetCursor, Cursors.Wait);
            Raise(SetRefreshBtnEnabled, false);
            Raise(SetNoUpdatesAvailVisibility, Visibility.Hidden);
            Raise(SetUpdatingUpdatesVisibility, Visibility.Visible);
            ClientManager.RefreshEnvironment();
            pluginmanager.ForceRefreshInventory();
            Raise(SetRefreshBtnEnabled, true);
        }

        private void ShowProducts()
        {
            int count = pluginmanager.ProductInfo(ref products);
            gridUpdates.RefreshData();
            Raise(SetUpdatingUpdatesVisibility, Visibility.Hidden);
            Raise(SetNoUpdatesAvailVisibility, count == 0 ? Visibility.Visible : Visibility.Hidden);
            if (SetRefreshData != null)
                SetRefreshData(this, new EventArgs<int, DateTime>(pluginmanager.tsUpdateDuration, pluginmanager.dtmLastUpdate));
            EnableDownloads();
            Raise(SetCursor, Cursors.Arrow);
        }

        private void EnableDownloads()
        {
            bool selected = gridUpdates.SelectedItems.Count > 0;
            Raise(SetDownLoadnInstallEnabled, selected);
            Raise(SetDownloadOnlyEnabled, selected);
        }

        public void DownLoadnInstallUpdates(ProgressBarEdit progress)
        {
            Download(progress, true);
            CheckForUpdates();
        }

        public void DownLoadUpdates(ProgressBarEdit progress)
        {
            Download(progress, false);
        }

        private void Download(ProgressBarEdit progress, bool install)
        {
            List<BindingProduct> selected = gridUpdates.SelectedItems.Cast<BindingProduct>().ToList();
            List<BindingProduct> done = new List<BindingProduct>();
            HistoryStorage history = new HistoryStorage();
            for (int i = 0; i < selected.Count; i++)
            {
                BindingProduct bp = selected[i];
                string message;
                try
                {
                    int finished = i;
                    message = pluginmanager.updateManager.DownloadUpdate(bp, install, percent =>
                    {
                        progress.Value = (finished * 100 + percent) / selected.Count;
                        DevExpress.Xpf.Core.DispatcherHelper.DoEvents();
                    });
                }
                catch (Exception ex)
                {
                    MyOutput.LogException(ex, ReflectionUtil.get_current_method_name(), "");
                    message = ex.Message;
                }
                if (string.IsNullOrEmpty(message))
                    done.Add(bp);
                else
                    logger.Warn("{0} {1}: {2}", bp.ProductName, bp.UpdateName, message);
                history.HistoryList.Add(new HistoryEntry(bp.ProductName, bp.UpdateName, bp.NewVersion, string.IsNullOrEmpty(message)));
            }
            history.StoreMe();
            progress.Value = progress.Maximum;
            Notify(install ? INSTALLEDLIST : DOWNLOADEDLIST, done);
        }

        /// <summary>Mails the finished updates to the list's recipients; a mail failure is only logged.</summary>
        private void Notify(int listIndex, List<BindingProduct> done)
        {
            if (done.Count == 0 || mailmanager.addEmailsToList(listIndex).TrueForAll(string.IsNullOrWhiteSpace))
                return;
            try
            {
                string names = string.Join(", ", done.Select(bp => bp.ProductName).Distinct());
                string status = Localization.GetString(products.Count > done.Count ? "UpdatesAvailable" : "NoneAvailable");
                mailmanager.sendEmail(listIndex, names, mailmanager.getBody(listIndex, names, done, status), ClientManager.SAUEnvironment.download.directory);
            }
            catch (Exception ex)
            {
                MyOutput.LogException(ex, ReflectionUtil.get_current_method_name(), "");
            }
        }

        private void GridUpdates_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            EnableDownloads();
        }

        private void Hyperlink_RequestNavigate(object sender, RequestNavigateEventArgs e)
        {
            if (e.Uri != null && !string.IsNullOrEmpty(e.Uri.ToString()))
                System.Diagnostics.Process.Start(e.Uri.ToString());
        }

        private void BusinessCare_Click(object sender, RoutedEventArgs e)
        {
            if (JumpToBusinessCare != null)
                JumpToBusinessCare(this, EventArgs.Empty);
        }
    }
}

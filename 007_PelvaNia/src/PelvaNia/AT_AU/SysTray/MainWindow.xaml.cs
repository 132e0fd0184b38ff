/*
 * Runs a hidden WPF window that owns a tray icon and its context menu. When the window is built,
 * it starts the background service if that service is not running. It then asks the plugin manager
 * for pending invoices and updates, shows a balloon when either exists, and decides which menu
 * entries are visible. The invoice count cached by CheckForUpdate is shared by the constructor's
 * menu setup and the review-invoices handler. The service entry's header text also serves as the
 * window's record of the service state.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Security.Principal;
using System.Windows;
using System.Windows.Controls.Primitives;
using Microsoft.Shell;
using NLog;
using PelvaNia.AT_AU.SysTray.Commands;
using PelvaNia.AT_AU.Util;
using PelvaNia.AT_AU.Util.Resources;
using Localization = PelvaNia.AT_AU.Util.Resources.Localization;
using WPFLocalizeExtension.Engine;

namespace PelvaNia.AT_AU.SysTray
{
    /// <summary>
    /// Interaction logic for MainWindow.xaml
    /// </summary>
    public partial class MainWindow
    {

        private static readonly Logger logger = LogManager.GetCurrentClassLogger();


        private IconCommands _OpenSageAU;

        /// <summary>
        /// This manager is created once with an empty string and reused for every inventory refresh
        /// and invoice launch.
        /// </summary>
        private PluginManager pluginManager = new PluginManager("");


        /// <summary>
        /// Holds the number of invoices reported by the last CheckForUpdate. It stays 0 until that
        /// call succeeds.
        /// </summary>
        private int invoicecount;


        public MainWindow()
        {
            try{
                this.InitializeComponent();
                if (!ServiceManager.IsRunning)
                {
                    ServiceManager.Start();
                }
                this.DataContext = this;
                this.Hide();
                // This must run before the invoice menu check further down, because it is what
                // sets invoicecount. If it fails, the count stays 0 and the invoice entry is
                // hidden.
                this.CheckForUpdate();
                this.AboutMenu.Visibility = Visibility.Collapsed;
            
                // Only members of the local Administrators role see the service toggle. Its header
                // starts as Stop when the service is running, Start when it is stopped, and the NA
                // text for any other state.
                bool role = new WindowsPrincipal(WindowsIdentity.GetCurrent()).IsInRole(WindowsBuiltInRole.Administrator);
                if (role)
                {
                    if(ServiceManager.IsRunning)
                    {
                        this.ServcieAction.Header = Localization.GetString("ServiceStop");
                    }
                    else if (ServiceManager.IsStopped)
                    {
                        this.ServcieAction.Header = Localization.GetString("ServiceStart");
                    }
                    else
                    {
                        this.ServcieAction.Header = Localization.GetString("ServiceNA");
                    }
                }
                else
                {
                    this.ServcieAction.Visibility = Visibility.Collapsed;
                }

                if (invoicecount > 0)
                {
                    InvoiceAction.Visibility = Visibility.Visible;
                } else
                {
                    InvoiceAction.Visibility = Visibility.Collapsed;
                }

            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message, ReflectionUtil.get_current_method_name());
                MyOutput.LogException(e, ReflectionUtil.get_current_method_name());
            }

        }


        /// <summary>
        /// The tray icon is disposed before the base close logic runs. If disposing throws,
        /// base.OnClosing is skipped and the error is shown and logged.
        /// </summary>
        protected override void OnClosing(System.ComponentModel.CancelEventArgs e)
        {
            try
            {
                this.SAUSysTray.Dispose();
                base.OnClosing(e);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, ReflectionUtil.get_current_method_name());
                MyOutput.LogException(ex, ReflectionUtil.get_current_method_name());
            }
        }


        /// <summary>
        /// Shows the about window.
        /// </summary>
        private void MenuItem_About_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                var aboutWindow = new AboutInfo();
                aboutWindow.Show();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, ReflectionUtil.get_current_method_name());
                MyOutput.LogException(ex, ReflectionUtil.get_current_method_name());
            }
        }

        
        /// <summary>
        /// Closes the main window.
        /// </summary>
        private void MenuItem_Exit_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                
                this.Close();
                
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, ReflectionUtil.get_current_method_name());
                MyOutput.LogException(ex, ReflectionUtil.get_current_method_name());
            }
        }


        /// <summary>
        /// The header text is treated as the expected service state and compared with the real
        /// state. When they agree, the click toggles the service and flips the label. When they
        /// disagree, the click only relabels. For example, if the service was stopped elsewhere
        /// while the header still reads Stop, the first click sets the header to Start without
        /// starting anything, and a second click starts the service. Unlike the other handlers,
        /// this one has no try block, so a failing Start or Stop propagates.
        /// </summary>
        private void MenuItemService_Click(object sender, RoutedEventArgs e)
        {
            bool running = ServiceManager.IsRunning;
            
            if(running && this.ServcieAction.Header.ToString() == Localization.GetString("ServiceStop"))
            {
                ServiceManager.Stop();
                this.ServcieAction.Header = Localization.GetString("ServiceStart");

            } 
            else if(!running && this.ServcieAction.Header.ToString() == Localization.GetString("ServiceStart"))
            {
                ServiceManager.Start();
                this.ServcieAction.Header = Localization.GetString("ServiceStop");
            }


            else if(running)
            {
                if(this.ServcieAction.Header.ToString() == Localization.GetString("ServiceStart") || this.ServcieAction.Header.ToString() == Localization.GetString("ServiceNA"))
                {
                    this.ServcieAction.Header = Localization.GetString("ServiceStop");
                }
                else
                {
                    this.ServcieAction.Header = Localization.GetString("ServiceNA");
                }
            }
            else
            {
                if(this.ServcieAction.Header.ToString() == Localization.GetString("ServiceStop") || this.ServcieAction.Header.ToString() == Localization.GetString("ServiceNA"))
                {
                    this.ServcieAction.Header = Localization.GetString("ServiceStart");
                }
                else
                {
                    this.ServcieAction.Header = Localization.GetString("ServiceNA");
                }
            }

        }

        /// <summary>
        /// Refreshes the client environment and the plugin inventory, then caches the invoice
        /// count. Invoices take priority: with 3 invoices the balloon is built with 3 and the
        /// update flag is not consulted. With no invoices but an update available, the balloon is
        /// built with 0. Each balloon stays up for 15000 ms, and nothing is shown when neither case
        /// applies.
        /// </summary>
        internal void CheckForUpdate()
        {
            try {
                ClientManager.RefreshEnvironment();
                this.pluginManager.ForceRefreshInventory();
                this.invoicecount = this.pluginManager.CountInvoicesAvailable;
                if (invoicecount > 0)
                {

                    UpdateAvailPopup popup = new UpdateAvailPopup(invoicecount);
                    SAUSysTray.ShowCustomBalloon(popup, PopupAnimation.Slide, 15000);

                }
                else if (this.pluginManager.IsUpdateAvailable)
                {
                    UpdateAvailPopup popup = new UpdateAvailPopup(0);
                    SAUSysTray.ShowCustomBalloon(popup, PopupAnimation.Slide, 15000);
                }

            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message, ReflectionUtil.get_current_method_name());
                MyOutput.LogException(e, ReflectionUtil.get_current_method_name());
            }
        }


        internal void OpenSAU()
        {

            // The console program is expected to sit beside this executable. This path is built
            // outside the try block, so a failure here is not caught below.
            string filepath = Path.Combine(Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath), "PelvaNia.AT_AU.Console.exe");

            try
            {
                // The loading balloon is shown before the process starts, so if Process.Start
                // fails, the balloon stays up while the error box appears.
                LoadingPopup popup = new LoadingPopup();
                popup.BalloonTitle = Localization.GetString("BalloonNotificationTitle");
                SAUSysTray.ShowCustomBalloon(popup, PopupAnimation.Slide, 15000);

                Process.Start(filepath);
                
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message, ReflectionUtil.get_current_method_name());
                MyOutput.LogException(e, ReflectionUtil.get_current_method_name());
            }

        }

        #region CommandsSectionOpenSage

        /// <summary>
        /// The command is created on first read and then reused. Its predicate always returns true,
        /// so the command is never disabled, and executing it calls OpenSAU and ignores the
        /// parameter.
        /// </summary>
        public IconCommands OpenSageAU
        {
            get
            {
                if (_OpenSageAU == null)
                {
                    _OpenSageAU = new IconCommands(
                        p =>
                        {
                            this.OpenSAU();
                        },
                        p => { return true; });
                }

                return _OpenSageAU;
            }
        }

        #endregion

        /// <summary>
        /// Uses the count from the last CheckForUpdate rather than a fresh one, so invoices that
        /// arrived since then are not launched until another check runs.
        /// </summary>
        private void MenuItem_ReviewInvoices_Click(object sender, RoutedEventArgs e)
        {
            if (this.invoicecount > 0)
            {
                this.pluginManager.LaunchInvoices();
            }
               
        }
    }
}

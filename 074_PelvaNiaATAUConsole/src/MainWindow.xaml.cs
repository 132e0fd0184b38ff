/*
 * Hosts the console's main window, whose content area changes with the left navigation bar. Menu
 * clicks, group changes and the updates grid's business care jump all pass through
 * ManageMenuSelection. It matches localized menu text to a content control, a banner title and a
 * help id. LaunchHelp later appends that help id to a help page it opens in the default browser.
 * The AvailableUpdates page is built once and reused, while every other page is created anew on
 * each selection.
 */
using System;
using System.Diagnostics;
using System.IO;
using DevExpress.Xpf.NavBar;
using PelvaNia.AT_AU.Util;
using System.Reflection;
using System.Windows.Controls;
using System.Windows.Input;
using System.Runtime.InteropServices;
using NLog;
using Microsoft.Win32;
using wf = System.Windows.Forms;

namespace PelvaNia.AT_AU.Console
{
    /// <summary>
    /// Interaction logic for MainWindow.xaml
    /// </summary>
    public partial class MainWindow : System.Windows.Window
    {
        private static readonly Logger logger = LogManager.GetCurrentClassLogger();
        /// <summary>
        /// Help context ids: the one for the page being shown is kept in currenthelpid and sent as
        /// the URL fragment of the help page.
        /// </summary>
        private const int IDHWELCOME = 1000;
        private const int IDHCONFIGDOWNLOADWINDOW = 1001;
        private const int IDHCONFIGPROXYWINDOW = 1002;
        private const int IDHCONFIGUPDATEWINDOW = 1003;
        private const int IDHHISTORYWINDOW = 1004;
        private const int IDHMANAGEUPDATESWINDOW = 1005;
        private const int IDHNOTIFICATIONWINDOW = 1006;
        private const int IDHMANAGEMSWINDOW = 1007;

        /// <summary>
        /// SetWindowPos flags combined in LaunchHelp so the browser window is shown without
        /// changing its size or position.
        /// </summary>
        private const UInt32 SWPNOSIZE = 0x0001;
        private const UInt32 SWPNOMOVE = 0x0002;
        private const UInt32 SWPSHOWWINDOW = 0x0040;

        /// <summary>
        /// A zero insert-after handle is HWND_TOP, which puts the window at the top of the z-order.
        /// </summary>
        private static readonly IntPtr hwndtop = new System.IntPtr(0);

        /// <summary>
        /// Kept for the window's lifetime so the updates page keeps its state when the user
        /// navigates away and back.
        /// </summary>
        private readonly AvailableUpdates inMemAvailableUpdates;

        [DllImport("user32.dll", SetLastError = true)]
        public static extern bool SetWindowPos(
           IntPtr hwnd,           // window handle
           IntPtr hwndinsertafter,      // placement-order handle
           int x,                 // horizontal position
           int y,                 // vertical position
           int w,                 // width
           int h,                 // height
           uint uflags);           // window positioning flags

        public MainWindow()
        {
            InitializeComponent();

            if (inMemAvailableUpdates == null)
            {
                inMemAvailableUpdates = new AvailableUpdates(this);
            }

            BannerTitle.Text = GetLocalString("ManageUpdates");
            curVersion.Text = "v" + Assembly.GetExecutingAssembly().GetName().Version.ToString();

            currenthelpid = IDHMANAGEUPDATESWINDOW;
            ManagedContent.Content = inMemAvailableUpdates;
            // The updates grid can ask to jump to the business care page, and the updates page can
            // change this window's cursor, for example to show it is busy.
            inMemAvailableUpdates.gridManageUpdates.JumpToBusinessCare += gridManageUpdates_JumpToBusinessCare;
            inMemAvailableUpdates.SetCursor += inMemAvailableUpdates_SetCursor;
        }

        //Allow the Available Updates Page to change the Mouse Cursor in the MainWindow
        void inMemAvailableUpdates_SetCursor(object sender, EventArgs<Cursor> e)
        {
            Cursor = e.Value;
        }

        void gridManageUpdates_JumpToBusinessCare(object sender, EventArgs e)
        {
            ManageMenuSelection(GetLocalString("SageBusinessCare"));
            navBar.ActiveGroup = SageBusinessCare;
        }

        //Get the Ability to Pull non-xaml Help Screens
        public AvailableUpdates availableUpdates
        {
            get { return inMemAvailableUpdates; }
        }

        /// <summary>
        /// Starts at the welcome id, but the constructor replaces it with the manage updates id
        /// before the window is shown.
        /// </summary>
        private int currenthelpid = IDHWELCOME;

        private static string GetLocalString(string resourceKey)
        {
           return PelvaNia.AT_AU.Util.Resources.Localization.GetString(resourceKey);
        }

        private static string GetDefaultBrowserPath()
        {
            string urlAssociation = @"http\shell\open\command";

            RegistryKey browserKey = Registry.ClassesRoot.OpenSubKey(urlAssociation, false);
            // The default value of the http open command holds the browser path in quotes. For
            // "C:\b.exe" -- "%1", splitting on '"' gives "", C:\b.exe, " -- ", %1, "", so index 1
            // is the path.
            return ((string)browserKey.GetValue(null, null)).Split('"')[1];
        }

        /// <summary>
        /// Manage which left hand menu option is being requested, and display the content area appropriately
        /// </summary>
        /// <param name="selection">Localized text of the menu option</param>
        private void ManageMenuSelection(string selection)
        {
            // Selections are compared with localized strings, so the caller must pass the
            // displayed text in the current culture. Text that matches no branch leaves the
            // content, banner and help id unchanged.
            if (selection == GetLocalString("ManageUpdates"))
            {
                ManagedContent.Content = inMemAvailableUpdates;
                BannerTitle.Text = selection;
                currenthelpid = IDHMANAGEUPDATESWINDOW;
            }

            else if (selection == GetLocalString("Notification"))
            {
                ManagedContent.Content = new NotificationSetup();
                BannerTitle.Text = selection;
                currenthelpid = IDHNOTIFICATIONWINDOW;
            }

            else if (selection == GetLocalString("History"))
            {
                ManagedContent.Content = new History();
                BannerTitle.Text = selection;
                currenthelpid = IDHHISTORYWINDOW;
            }

            else if (selection == GetLocalString("SageBusinessCare"))
            {
                // Receives this window so the business care page can refer back to it.
                ManagedContent.Content = new MSoverride(this);
                BannerTitle.Text = GetLocalString("SageBusinessCare2Line");
                currenthelpid = IDHMANAGEMSWINDOW;
            }

            else if (selection == GetLocalString("Update"))
            {
                // The three configuration items share the "Configuration" banner and differ only
                // in content and help id.
                ManagedContent.Content = new Config_Update();
                BannerTitle.Text = GetLocalString("Configuration");
                currenthelpid = IDHCONFIGUPDATEWINDOW;
            }

            else if (selection == GetLocalString("Proxy"))
            {
                ManagedContent.Content = new Config_Proxy();
                BannerTitle.Text = GetLocalString("Configuration");
                currenthelpid = IDHCONFIGPROXYWINDOW;
            }

            else if (selection == GetLocalString("Download"))
            {
                ManagedContent.Content = new Config_Download();
                BannerTitle.Text = GetLocalString("Configuration");
                currenthelpid = IDHCONFIGDOWNLOADWINDOW;
            }
        }

        /// <summary>
        /// When a menu option is selected via the left hand navigation bar, this event handler receives notification.  The event
        /// is passed onto a handler that determineds the actual option requested.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void LeftPane_ItemSelected(object sender, NavBarItemSelectedEventArgs e)
        {
            ManageMenuSelection(e.Item.Content.ToString());
        }

        private void LeftPan_ActiveGroupChanged(object sender, NavBarActiveGroupChangedEventArgs e)
        {
            // The Configuration group stays expanded and opens on its first item, Update, with the
            // selection index set to match.
            if (e.Group.Header.ToString() == GetLocalString("Configuration"))
            {
                //Keep the configuration option open.
                e.Group.IsExpanded = true;
                ManageMenuSelection(GetLocalString("Update"));
                e.Group.SelectedItemIndex = 0;
            }
            else
            {
                ManageMenuSelection(e.Group.Header.ToString());
                if (navBar.Groups.Count > 1)
                {
                    // Any other group collapses whichever group is second, if there is more than
                    // one group.
                    navBar.Groups[1].IsExpanded = false;
                }
            }
        }

        private void Help_Clicked(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            LaunchHelp();
        }

        private void IsLoaded(object sender, System.Windows.RoutedEventArgs e)
        {
            // Closes the splash screen that the application showed before this window was built,
            // once the window has loaded.
            Splasher.CloseSplash();
        }

        private void MainWindow_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.F1)
            {
                LaunchHelp();
            }
        }

        private void LaunchHelp()
        {
            try
            {
                // Startup sets the current directory to the executable's folder, so the help path
                // resolves next to the program and becomes a file URI.
                var uri = new System.Uri(Path.Combine(
                  Directory.GetCurrentDirectory(),
                  GetLocalString("WebHelpPath"), "Default_CSH.htm"));

                var arguments = string.Format(@"""{0}#{1}""", uri, currenthelpid);
                Process p = Process.Start(GetDefaultBrowserPath(), arguments);

                // Raises the browser window to the top so help appears above the console.
                SetWindowPos(p.MainWindowHandle, hwndtop, 0, 0, 0, 0, SWPSHOWWINDOW | SWPNOMOVE | SWPNOSIZE);
            }

            catch (Exception ex)
            {
                // Any failure is only logged, and the console stays as it is.
                MyOutput.LogException(ex, ReflectionUtil.get_current_method_name(), "");
            }
        }

        private void IsMainWindowInitialized(object sender, EventArgs e)
        {
        }
    }
}

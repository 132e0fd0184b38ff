/*
 * Starts the launcher: it exits at once without arguments or when run under an executable name
 * other than the assembly's, then configures log4net, logs unhandled exceptions, sets up visual
 * styles and skins, stores the arguments with the command handler and runs the main form.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Security;
using System.Windows.Forms;

using Microsoft.Win32.SafeHandles;

using log4net;
using log4net.Config;

using DevExpress.Skins;
using DevExpress.XtraSplashScreen;
using DevExpress.UserSkins;

using Sage.Erp100.Common;
using Sage.Erp100.Launcher.Command;
using Sage.Erp100.Launcher.Properties;

namespace Sage.Erp100.Launcher
{
    internal static class Program
    {
        private static readonly ILog _log = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);

        private static bool _extraSkins;

        /// <summary>
        /// Returns false when LauncherSkins.dll is absent from the launcher folder or fails to load
        /// or register; the result is exposed through ExtraSkins.
        /// </summary>
        private static bool LoadExtraSkins()
        {
            //Load any custom skins from LauncherSkins.dll
            var skinFile = Path.Combine(PathingUtils.Launcher, @"LauncherSkins.dll");
            if (!File.Exists(skinFile))
                return false;

            try
            {
                //Load the assembly and register it into DevExpress
                var skinAssembly = Assembly.LoadFile(skinFile);
                return SkinManager.Default.RegisterAssembly(skinAssembly);
            }
            catch (Exception)
            {
                //Exception occurred, don't register it
                return false;
            }
        }

        private static void OnUnhandledException(object sender, UnhandledExceptionEventArgs unhandledExceptionEventArgs)
        {
            // ExceptionObject need not be an Exception, in which case ex is null and only the
            // message is logged.
            Exception ex = unhandledExceptionEventArgs.ExceptionObject as Exception;
            _log.Fatal("Unhandled exception.", ex);

        }
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        private static void Main(string[] args)
        {
            if ((args == null) || (args.Length == 0))
                return;

            string executableName = Path.GetFileName(Application.ExecutablePath).ToLower();
            // The assembly's simple name is the part of its full name before the first comma, so a
            // full name like Launcher, Version=... gives launcher.exe; a renamed executable stops
            // here.
            string launcherExecutableName = Assembly.GetExecutingAssembly().FullName.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries)[0].ToLower().Trim() + ".exe";
            if (!string.Equals(executableName, launcherExecutableName, StringComparison.OrdinalIgnoreCase))
                return;

            // Set this so that the log4net configuration file finds the correct folder locations
            // to write logs to, etc.
            GlobalContext.Properties["pid"] = Process.GetCurrentProcess().Id;
            XmlConfigurator.Configure();

            AppDomain.CurrentDomain.UnhandledException += OnUnhandledException;

            Application.OleRequired();
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            _extraSkins = LoadExtraSkins();

            SkinManager.EnableFormSkins();

            if (Settings.Default.BonusSkins)
            {
                //Register the bonus skins
                BonusSkins.Register();
            }

            // The command line is stored before MainForm is constructed.
            CommandHandler.SetCommandLine(args);

            Application.Run(new MainForm());
        }

        public static bool ExtraSkins => _extraSkins;
    }
}

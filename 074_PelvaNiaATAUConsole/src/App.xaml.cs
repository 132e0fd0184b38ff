using System;
using System.Collections.Generic;
using System.Windows;
using Microsoft.Shell;
using System.IO;
using System.Reflection;
using PelvaNia.AT_AU.Util;
using NLog;
using System.Threading;
using System.Globalization;
using System.Security;
using PelvaNia.AT_AU.Util.Resources;

namespace PelvaNia.AT_AU.Console
{
    /// <summary>
    /// Interaction logic for App.xaml
    /// </summary>
    public partial class App : Application, ISingleInstanceApp
    {
        private static Logger logger = LogManager.GetCurrentClassLogger();
        private const string Unique = "PelvaNia.AT_AU.Console";

        [STAThread]
        public static void Main()
        {
            bool bServiceStarted = false;
            bool bKillConsole = false;

            //Determine how the system was started
            string[] parameters;
            // Only the first /service or /kill argument counts; the loop stops at whichever comes
            // first, so "/kill /service" kills and never hands off to the service.
            parameters = System.Environment.GetCommandLineArgs();
            for (int i = parameters.GetLowerBound(0); i <= parameters.GetUpperBound(0); i++)
            {
                logger.Debug("Testing Command Line Args {0}", parameters[i]);
                if (String.Equals(parameters[i], "/service", StringComparison.CurrentCultureIgnoreCase))
                {
                    logger.Trace("Is Service Running?");
                    // When /service is given but the service is not running, the loop goes on and
                    // the console starts normally in this process.
                    if (ServiceManager.IsRunning)
                    {
                        logger.Info("Launching Console from Service");
                        ServiceManager.ExecuteCommand((int)ServiceManager.ICommands.Console);
                        bServiceStarted = true;
                        break;
                    }
                    else
                    {
                        logger.Trace("Servcie is not running");
                    }
                }
                else if (String.Equals(parameters[i], "/kill", StringComparison.CurrentCultureIgnoreCase))
                {
                    logger.Trace("Terminiating console with /kill command.");
                    bKillConsole = true;
                    break;
                }
            }

            //If the Console is going to be launched from the Service, the console should terminate and let the service handle
            //the launching by itself.
            if (!bServiceStarted)
            {
                //Set the Console Directory to the Executing Location
                System.Environment.CurrentDirectory =
                    Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);

                // Allow single instance only.
                if (SingleInstance<App>.InitializeAsFirstInstance(Unique))
                {
                    // A /kill that reaches the first instance starts no window, so it only takes
                    // and releases the single-instance slot.
                    if (!bKillConsole)
                    {
                        //Splash Screen
                        Splasher.Splash = new SplashScreen();
                        Splasher.ShowSplash();

                        var application = new App();
                        // Cultures must be set before InitializeComponent so that the localized
                        // XAML resources resolve in the chosen language.
                        application.InitializeCultures();

                        application.InitializeComponent();

                        #region "Check for Self Update..."

                        try
                        {
                            ClientManager p = new ClientManager();
                            // A true result means the client updated itself, so this process ends
                            // without showing the window.
                            bool blnUpdatedSelf = p.UpdateSelf((int)ClientManager.ECMUpdateMode.StockClient);

                            //Only run the console when no self update took place; a running service is restarted first.
                            if (!blnUpdatedSelf)
                            {
                                if (ServiceManager.IsRunning)
                                {
                                    // The service is restarted before the console runs, so it
                                    // picks up the client as it now stands.
                                    ServiceManager.ExecuteCommand((int)ServiceManager.ICommands.Restart);
                                }
                                application.Run();
                            }
                        }

                        catch (Exception ex)
                        {
                            // Any failure in the self-update or the run is logged only; Main then
                            // falls through to the single-instance cleanup.
                            MyOutput.LogException(ex, ReflectionUtil.get_current_method_name(), "");
                        }

                        #endregion
                    }

                    // Allow single instance only.
                    // After initial set-up clean up single instance.  This code did not get entered
                    // by the 2nd instance of the executable.  This also allows first instance to use the
                    // Single Instance Code if it wishes during it processing.
                    SingleInstance<App>.Cleanup();
                }
                else
                {
                    if (bKillConsole)
                    {
                        // A /kill sent to an already running console asks ClientManager to shut it
                        // down.
                        ClientManager.ShutDownConsole();
                    }

                    //Since we are not launching the console a second time, 
                    //do not start the Application, wait for a Window Post
                }
            }
            else
            {
                logger.Debug("Exiting Console to Launch from Service.");
            }
        }

        /// <summary>
        /// This runs in the first instance when a later launch passes its arguments to it. Only
        /// /kill has an effect; any other argument is ignored and true is still returned.
        /// </summary>
        public bool SignalExternalCommandLineArgs(IList<string> args)
        {
            // handle command line args of second instance
            for (int i = 0; i < args.Count; ++i)
            {
                if (String.Equals(args[i], "/kill", StringComparison.CurrentCultureIgnoreCase))
                {
                    if (Application.Current != null)
                    {
                        Application.Current.Shutdown();
                    }
                    break;

                }
            }

            return true;
        }

        /// <summary>
        /// Handle the Culture for GUI Elements
        /// </summary>
        private void InitializeCultures()
        {
            // Rules: an empty setting uses the OS culture. An unknown name such as "xx-YY" is
            // retried with its first two letters, "xx". If that also fails, invariant culture is
            // used.
            CultureInfo culture = CultureInfo.InvariantCulture;

            try
            {
                if (string.IsNullOrEmpty(Console.Properties.Settings.Default.Culture))
                {
                    culture = CultureInfo.CurrentCulture;
                }
                else
                {
                    culture = new CultureInfo(Console.Properties.Settings.Default.Culture);
                }
            }
            catch (CultureNotFoundException)
            {
                try
                {
                    // A setting shorter than two characters makes Substring throw; the catch below
                    // then falls back to invariant culture.
                    culture = new CultureInfo(Console.Properties.Settings.Default.Culture.Substring(0, 2));
                }
                catch (System.Exception)
                {
                    culture = CultureInfo.InvariantCulture;
                }
            }
            finally
            {
              // The finally block applies the culture on every path, so the localizer and the
              // thread cultures always match.
              WPFLocalizeExtension.Engine.LocalizeDictionary.Instance.Culture = culture;
              Thread.CurrentThread.CurrentCulture = culture;
              Thread.CurrentThread.CurrentUICulture = culture;
            }
        }
    }
}

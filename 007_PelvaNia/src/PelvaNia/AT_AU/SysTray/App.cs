using System;
using System.Windows;

namespace PelvaNia.AT_AU.SysTray
{
    /// <summary>
    /// Start of the tray program: the main window holds the tray icon and stays hidden; closing it
    /// (Exit in the tray menu) ends the program.
    /// </summary>
    public class App : Application
    {
        [STAThread]
        public static void Main()
        {
            App app = new App { ShutdownMode = ShutdownMode.OnMainWindowClose };
            app.MainWindow = new MainWindow();
            app.Run();
        }
    }
}

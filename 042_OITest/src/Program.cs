using System;
using System.Windows.Forms;

namespace OITest
{
    /// <summary>
    /// Runs the single Windows Forms window on an STA thread, which apartment-threaded COM objects
    /// need.
    /// </summary>
    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new MainForm());
        }
    }
}

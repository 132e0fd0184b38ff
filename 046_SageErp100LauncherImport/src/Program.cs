/*
 * Starts the import tool as a Windows Forms application: it sets up visual styles and text
 * rendering, tries to register extra DevExpress skins from the Launcher folder, enables skinned
 * forms and runs ImportForm until that form closes.
 */
using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using DevExpress.Skins;
using Sage.Erp100.Common;

namespace Sage.Erp100.Launcher.Import
{
    internal static class Program
    {
        #region Private Methods
        /// <summary>
        /// Returns false when LauncherSkins.dll is missing from the Launcher folder or when loading
        /// or registering it throws; otherwise returns what RegisterAssembly reports.
        /// </summary>
        private static bool LoadExtraSkins()
        {
            string file = Path.Combine(PathingUtils.Launcher, "LauncherSkins.dll");
            if (!File.Exists(file))
            {
                return false;
            }

            try
            {
                Assembly asm = Assembly.LoadFile(file);
                return SkinManager.Default.RegisterAssembly(asm);
            }
            catch (Exception)
            {
                return false;
            }
        }
        #endregion

        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            // Its result is ignored; skins are registered before the form is created, whose Load
            // handler then sets the skin by name.
            LoadExtraSkins();
            SkinManager.EnableFormSkins();

            Application.Run(new ImportForm());
        }
    }
}

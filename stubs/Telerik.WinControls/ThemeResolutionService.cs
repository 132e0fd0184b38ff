// Stands in for Telerik UI for WinForms' ThemeResolutionService (Telerik.WinControls.dll): it finds a theme
// package among the program's embedded resources and keeps the name of the theme the application uses.
// The stand-in controls draw with the system look, so a loaded package changes nothing on screen.
using System.Reflection;

namespace Telerik.WinControls
{
    public static class ThemeResolutionService
    {
        /// <summary>True when the program holds an embedded resource of that full name.</summary>
        public static bool LoadPackageResource(string packageResource)
        {
            Assembly program = Assembly.GetEntryAssembly() ?? Assembly.GetCallingAssembly();
            return program.GetManifestResourceInfo(packageResource) != null;
        }

        public static string ApplicationThemeName { get; set; }
    }
}

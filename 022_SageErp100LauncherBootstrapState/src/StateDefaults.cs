/*
 * Supplies the folder, file name and default values that State uses when it loads, saves and
 * resets bootstrap settings.
 */
namespace Sage.Erp100.Launcher.BootstrapState
{
	public static class StateDefaults
	{
		public const string Path = "Sage 100";
		public const string FileName = "bootstrap.json";
		public const string OldLauncher = "launcher.2016.exe";
		public const string Interpreter = "pvxwin32.exe";
		public const string NewLauncher = "launcher.2016.exe";
		public const int Selection = 1;
		public const bool Locked = false;
		/// <summary>
		/// When both files load, State keeps the larger of their two values.
		/// </summary>
		public const int BrowserEmulation = 11000;
	}
}

/*
 * Starts pvxwin64.exe from this executable's own directory and passes on every command-line
 * argument; with "-s" it waits and returns the child's exit code.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;

namespace PvxBootstrap
{
    internal class PvxBootstrap
    {
        private const string Pvxwin64FileName = "pvxwin64.exe";
        private const string ServiceFlag = "-s";

        [STAThread]
        static int Main(string[] args)
        {
            
            string appPath = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), Pvxwin64FileName);
            // "-s" may appear anywhere, in any case, and is still forwarded to the child.
            bool isServiceMode = args.Any(a => a.Equals(ServiceFlag, StringComparison.OrdinalIgnoreCase));

            // forward the args to the main app
            StringBuilder appArgs = new StringBuilder();

            foreach ( string arg in args )
            {
                // An argument with a space is quoted, so "a b" becomes ` "a b"`; the leading space
                // is trimmed below.
                appArgs.Append(arg.Contains(" ") ? $" \"{arg}\"" : $" {arg}");
            }

            ProcessStartInfo startInfo = new ProcessStartInfo
            {
                FileName = appPath,
                Arguments = appArgs.ToString().Trim(),
                UseShellExecute = true,
                ErrorDialog = true,
            };

            try
            {
                Process p = Process.Start(startInfo);

                // Otherwise the bootstrap returns at once and doesn't track the child.
                if (isServiceMode)
                {
                    p?.WaitForExit();
                    // With shell execute Start can return null, which yields 0.
                    return p?.ExitCode ?? 0;
                }
                return 0;
            }
            catch (Win32Exception win32Ex)
            {
                // A failed start, such as a missing exe, returns the Win32 error code.
                return win32Ex.NativeErrorCode;
            }
        }
    }
}

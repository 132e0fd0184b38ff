/*
 * Starts a given executable with optional arguments, first waiting for other processes with this
 * program's name to exit and, if asked, for an open msiexec window to close. Main reads up to
 * three positional arguments: the path, one argument string, and a true/false flag. GetRunningMSI
 * takes one msiexec window title, and WaitForMSI then blocks on each msiexec process whose title
 * contains it. Any exception shows a message box and is rethrown.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows;

namespace ProcessRunner
{
    class Program
    {
        static void Main(string[] args)
        {
            try
            {
                // This runs before the argument checks, so even a call with no arguments blocks
                // until the other same-named processes end.
                WaitForOtherInstancesToComplete();

                if (args.Length < 1)
                {
                    Console.WriteLine("No arguments provided");
                    return;
                }

                string path = ExtractString(args, 0);
                if (!File.Exists(path))
                {
                    Console.WriteLine("Invalid path: " + path);
                    return;
                }

                // With no second argument this is an empty string, so the target starts with no
                // arguments.
                string argsForApp = ExtractString(args, 1);
                // A present third argument must parse as "true" or "false" in any letter case, or
                // bool.Parse throws; when absent the flag is false.
                var waitForMSI = ExtractBool(args, 2);

                if (waitForMSI)
                {

                    // The first non-blank msiexec window title found becomes the name to match; no
                    // msiexec process with such a title means no wait.
                    var installerProcess = GetRunningMSI();
                    if (installerProcess != null)
                    {
                        WaitForMSI(installerProcess);
                    }
                }

                Process.Start(new ProcessStartInfo(path, argsForApp) { CreateNoWindow = true });
            }
            catch (Exception ex)
            {
                ShowError(ex);
                // Rethrowing after the dialog lets the exception still end the process as
                // unhandled.
                throw;
            }
        }

        static void ShowError(Exception ex)
        {
            MessageBox.Show(ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error);
        }

        static bool ExtractBool(string[] args, int index)
        {
            // Because of the short-circuit, bool.Parse is called only when the index exists.
            return args.Length > index && bool.Parse(args[index]);
        }

        static string ExtractString(string[] args, int index)
        {
            if (args.Length > index)
                return args[index];

            return string.Empty;
        }

        static string GetRunningMSI()
        {
            Process[] processes = Process.GetProcessesByName("msiexec");
            foreach (Process process in processes)
                if (!String.IsNullOrWhiteSpace(process.MainWindowTitle))
                    return process.MainWindowTitle;
            return null;
        }

        static void WaitForMSI(string msiName)
        {
            Process[] processes = Process.GetProcessesByName("msiexec");
                       
            foreach (Process process in processes)
            {
                // Contains matches substrings, so a title "Setup" also matches "Setup Repair".
                // Matching processes are waited on one after another.
                if (process.MainWindowTitle.Contains(msiName) && !String.IsNullOrWhiteSpace(msiName))
                {
                    Console.WriteLine("Waiting for MSI installer to finish - '{0}'", msiName);
                    process.WaitForExit();
                }
            }

        }

        static void RunMSI(string path, string args = "")
        {
            Process p = new Process
            {
                StartInfo = { FileName = "msiexec" }
            };

            // A non-empty args replaces the whole command line, so path is then not passed at all.
            p.StartInfo.Arguments = String.IsNullOrEmpty(args) ? "/i \"" + path + "\"" : args;
            p.Start();
            p.WaitForExit();
        }

        static void WaitForOtherInstancesToComplete()
        {
            Process currentProcess = Process.GetCurrentProcess();
            string currentProcessName = currentProcess.ProcessName;
            // The Id check keeps this process from waiting on itself.
            foreach (Process process in Process.GetProcessesByName(currentProcessName).Where(p => p.Id != currentProcess.Id).ToList())
            {
                Console.WriteLine(String.Format("Waiting for process {0} to complete...", process.Id));
                process.WaitForExit();
            }
        }
    }
}

/*
 * Shows a report summary for an "al_" file named on the command line or picked in a file dialog.
 * Main settles the path, checks that the file exists and that its name ends in "al_", then hands
 * it to InspectFile, which reads six values from an ImportFile built on that path and shows them
 * in a message box. Any exception, including the one for a wrong extension, is caught in Main and
 * shown as a message box.
 */
using System;
using System.Windows.Forms;
using Evdavia.NET;
using System.IO;

namespace Evdavia.NET.WinUI.InspectExportFile
{
    static class Program
    {
        [STAThread]
        static void Main(string[] args)
        {
            System.Windows.Forms.Application.EnableVisualStyles();
            System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(false);

            try
            {

                string fileName = "";

                if (args.Length > 0)
                {
                    // Only the first argument is used; any others are ignored.
                    fileName = args[0];
                }
                else
                {
                    // prompt for file
                    OpenFileDialog openFileDialog = new OpenFileDialog();

                    openFileDialog.InitialDirectory = @"C:\temp\";

                    // On cancel, fileName stays empty, so the check below fails and the program
                    // ends without a message.
                    if (openFileDialog.ShowDialog() == DialogResult.OK)
                        fileName = openFileDialog.FileName;
                }

                // A missing file also ends the program silently; only a wrong extension raises an
                // error.
                if (fileName.Length > 0 && File.Exists(fileName))
                {
                    // ToLower makes the check case-insensitive, so "REPORT.AL_" passes.
                    if (fileName.ToLower().EndsWith("al_"))
                    {
                        InspectFile(fileName);
                    }
                    else
                    {
                        throw new Exception("The file is not of type al_");
                    }
                }

            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Error Occurred", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

        }

        private static void InspectFile(string fileName)
        {
            // Placeholders {0} to {5} match, in order, the six arguments passed to string.Format
            // below.
            string msg = "" +
                "Report Name: {0}" + Environment.NewLine + Environment.NewLine +
                "System Type: {1}" + Environment.NewLine + Environment.NewLine +
                "Report Type: {2}" + Environment.NewLine + Environment.NewLine +
                "Report Revision: {3}" + Environment.NewLine + Environment.NewLine +
                "Target Folder: {4}" + Environment.NewLine + Environment.NewLine +
                "Target Connection: {5}" + Environment.NewLine + Environment.NewLine;
            ImportFile file = new ImportFile(fileName);
            MessageBox.Show(string.Format(msg, file.ReportName, file.SystemType, file.ReportType, file.Revision, file.TargetFolder, file.TargetConnection), "Report Information", MessageBoxButtons.OK, MessageBoxIcon.Information);
            file = null;
        }
    }
}

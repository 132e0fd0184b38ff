/*
 * Backs up a repository folder into a cabinet file, and restores one from it, by running
 * cabarc.exe from a UR subfolder of the executing path. Backup and Restore first check the tool,
 * the repository folder and the backup file's folder. They then pass a built argument string to
 * Compress, which runs the tool with a hidden window through ShellAndWait and waits for it to
 * exit. Success is then judged by a file on disk: the cabinet for a backup, and evdavia.svd in the
 * target folder for a restore. Every failure inside either method is rethrown as a new Exception
 * that carries only the original message text.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;


namespace Evdavia.NET
{
    internal class BackupRoutines
    {
        #region "CabArc.exe" the win32 command line utility for zipping files

        /// <summary>
        /// Backs up the folder reported by RepositoryLocation and overwrites an existing backup
        /// file without asking.
        /// </summary>
        public bool Backup(string BackupFile)
        {
            string strRepPath = InternalConnectivity.RepositoryLocation.GetRepositoryFolderLocation();

            return Backup(BackupFile, strRepPath, false);
        }
        /// <summary>
        /// Restores into the folder reported by RepositoryLocation; with PromptOverwrite false,
        /// that folder's contents are replaced without asking.
        /// </summary>
        public bool Restore(string BackupFile)
        {
            string strRepPath = InternalConnectivity.RepositoryLocation.GetRepositoryFolderLocation();

            return Restore(BackupFile, strRepPath, false);
        }

        /// <summary>
        /// This function will backup the current repository to the location specified within the 
        /// BackupFile parameter
        /// </summary>
        /// <param name="BackupFile">The file name including full path location where you want to send the
        /// backup to. This should include both folder and an actual file name</param>
        /// <returns></returns>
        public bool Backup(string BackupFile, string RepositoryPath, bool PromptOverwrite)
        {
            string strTemplatePath = null;
            string strRepositoryPath = null;
            
            string strBackupFile = null;
            string strEvdaviaPath = null;


            bool bOverwrite = false;
            string cmd = null;
            string cmdArgs = null;

            try
            {
                strBackupFile = BackupFile;

                // An empty RepositoryPath leaves strRepositoryPath null, but the Directory.Exists
                // check below then throws before it is used, so past that check it always equals
                // RepositoryPath.
                if (RepositoryPath.Length > 0)
                {
                    strRepositoryPath = RepositoryPath;
                }
                // The tool path is built with WrapPath twice: an executing path of C:\App gives
                // C:\App\UR\ as strEvdaviaPath and C:\App\UR\cabarc.exe as the file checked,
                // whether or not the executing path ends in a backslash.
                if (Directory.Exists(WrapPath(GlobalSessionState.ExecutingPath()) + "UR"))
                {
                    if (File.Exists(WrapPath(WrapPath(GlobalSessionState.ExecutingPath()) + "UR") + "cabarc.exe"))
                    {
                        strEvdaviaPath = WrapPath(WrapPath(GlobalSessionState.ExecutingPath()) + "UR");
                    }
                    else
                    {
                        throw new Exception(WrapPath(WrapPath(GlobalSessionState.ExecutingPath()) + "UR") + "cabarc.exe file does not exist");
                    }
                }
                else
                {
                    throw new Exception(WrapPath(GlobalSessionState.ExecutingPath()) + "UR folder does not exist");
                }

                if (Directory.Exists(RepositoryPath) == false)
                {
                    throw new Exception(RepositoryPath + " folder does not exist.");
                }

                // A folder without a Templates subfolder is refused, so only folders laid out as a
                // repository can be backed up.
                strTemplatePath = WrapPath(RepositoryPath) + "Templates";
                if (Directory.Exists(strTemplatePath) == false)
                {
                    throw new Exception(strTemplatePath + " folder does not exist.");
                }

                // StripPathFromFile returns the folder part with its trailing backslash, or an
                // empty string when BackupFile holds no backslash; the empty string fails
                // Directory.Exists, so BackupFile must include a folder.
                string strBackupFolder = CommonRoutines.StripPathFromFile(strBackupFile);
                if (Directory.Exists(strBackupFolder) == false)
                {
                    throw new Exception("The specified backup folder " + strBackupFolder + " does not exist.");
                }

                // An existing backup file is deleted first, after a Yes from the user when
                // PromptOverwrite is true; answering No returns false without running the tool.
                if (File.Exists(strBackupFile) == true)
                {
                    if (PromptOverwrite == true)
                    {
                        bOverwrite = (MessageBox.Show("A file by the name [" + strBackupFile + "] already exists. Would you like to overwrite this file?", "Overwrite File", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes);
                    }
                    else
                    {
                        bOverwrite = true;
                    }

                    if (bOverwrite == true)
                    {
                        File.Delete(strBackupFile);
                    }
                    else
                    {
                        return false;
                    }
                }


                cmd = WrapPath(strEvdaviaPath) + "cabarc.exe";
                // -r and -p make cabarc recurse and keep folder names, -P takes the root-less
                // repository path added below so that prefix is removed from the stored names, and
                // the trailing N creates a new cabinet.
                cmdArgs = " -r -p -P ";

                // The source is the repository folder with a *.* wildcard, quoted so that paths
                // with spaces stay one argument.
                string strActionDirectory = "\"" + WrapPath(strRepositoryPath) + "*.*\"";
                string relativeSourcePath = RepositoryPath;

                // The trailing backslash is removed first so the root-less path below has none;
                // C:\Rep\Main\ and C:\Rep\Main both give Rep\Main.
                if (relativeSourcePath.EndsWith("\\"))
                {
                    relativeSourcePath = relativeSourcePath.Substring(0, relativeSourcePath.Length - 1);
                }
                // Drops the path's root, such as "C:\", so "C:\Rep\Main\" becomes "Rep\Main".
                relativeSourcePath = relativeSourcePath.Substring(Path.GetPathRoot(relativeSourcePath).Length);
                // With BackupFile D:\Bk\rep.cab and repository C:\Rep\Main, Compress assembles the
                // command line -r -p -P "Rep\Main" N "D:\Bk\rep.cab" "C:\Rep\Main\*.*", with a
                // leading space.
                Compress(cmd, strActionDirectory, strBackupFile, cmdArgs + "\"" + relativeSourcePath + "\" N ");

                // Compress throws only for exit code 1, so the existence of the cabinet is what
                // confirms the backup was written.
                if (File.Exists(strBackupFile) == true)
                {
                    return true;
                }
                else
                {
                    throw new Exception("" + "The backup was unsuccessful. " + System.Environment.NewLine + System.Environment.NewLine + "Please ensure that no one is currently logged in and holding the MetaData open and then try again.");
                }
            }
            catch (Exception ex)
            {
                // Only ex.Message is kept, so each message thrown above reaches the caller after
                // this prefix, and the original exception type is not passed on.
                throw new Exception("An error occurred attempting to perform the backup. The error was: " + System.Environment.NewLine + 
                    System.Environment.NewLine + ex.Message);
            }
        }

        /// <summary>
        /// Empties RepositoryPath and extracts BackupFile into it; it returns false only when the
        /// user declines the overwrite prompt, and every other failure throws.
        /// </summary>
        public bool Restore(string BackupFile, string RepositoryPath, bool PromptOverwrite)
        {
            string strmdbPath = null;
            string strBackupFile = null;
            string strEvdaviaPath = null;
            string cmd = null;
            string cmdArgs = null;
            try
            {
                strBackupFile = BackupFile;

                // With PromptOverwrite false, an existing repository folder is emptied without
                // asking, once the backup file has been found below.
                if (Directory.Exists(RepositoryPath) == true)
                {
                    bool bOverwrite = false;
                    if (PromptOverwrite == true)
                    {
                        bOverwrite = (MessageBox.Show("A folder by the name [" + RepositoryPath + "] already exists. Would you like to overwrite this folders contents?", "Overwrite File", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes);
                    }
                    else
                    {
                        bOverwrite = true;
                    }

                    // Declining returns before any other check, so the folder is left untouched.
                    if (bOverwrite == false)
                    {
                        return false;
                    }
                }

                if (RepositoryPath.Length > 0)
                {
                    strmdbPath = RepositoryPath;
                }

                // The tool lookup is the same as in Backup: cabarc.exe must exist in the UR
                // subfolder of the executing path.
                if (Directory.Exists(WrapPath(GlobalSessionState.ExecutingPath()) + "UR"))
                {
                    if (File.Exists(WrapPath(WrapPath(GlobalSessionState.ExecutingPath()) + "UR") + "cabarc.exe"))
                    {
                        strEvdaviaPath = WrapPath(WrapPath(GlobalSessionState.ExecutingPath()) + "UR");
                    }
                    else
                    {
                        throw new Exception(WrapPath(WrapPath(GlobalSessionState.ExecutingPath()) + "UR") + "cabarc.exe file does not exist");
                    }
                }
                else
                {
                    throw new Exception(WrapPath(GlobalSessionState.ExecutingPath()) + "UR folder does not exist");
                }

                // An existing folder is kept (only its contents are deleted below), so this fails
                // only for one that never existed.
                if (Directory.Exists(RepositoryPath) == false)
                {
                    throw new Exception(RepositoryPath + " folder does not exist.");
                }

                string strTemplatePath = WrapPath(RepositoryPath) + "Templates";

                // The backup file's folder must exist and then the file itself; both checks run
                // before anything is deleted.
                string strRestoreFolder = CommonRoutines.StripPathFromFile(strBackupFile);
                if (Directory.Exists(strRestoreFolder) == false)
                {
                    throw new Exception("The specified backup folder " + strRestoreFolder + " does not exist.");
                }
                if (File.Exists(strBackupFile) == false)
                {
                    throw new Exception("The specified backup file " + strBackupFile + " does not exist.");
                }

                // Only the contents are removed and the folder itself stays. Because every check
                // above runs first, a missing tool or backup file leaves the existing repository
                // intact.
                CommonRoutines.DeleteDirectoryContents(RepositoryPath);

                cmd = WrapPath(strEvdaviaPath) + "cabarc.exe";
                // X extracts the cabinet; -r and -p keep its stored folder layout, and -o lets the
                // tool write files without asking.
                cmdArgs = "-r -p -o X ";

                string strActionDirectory = "\"" + WrapPath(strmdbPath) + "\"";
                // Backslashes are doubled, so "C:\Rep\Main\" becomes "C:\\Rep\\Main\\" and the
                // final backslash is not read as escaping the closing quote under the usual
                // Windows argument rules.
                strActionDirectory = strActionDirectory.Replace("\\", "\\\\");
                // Compress here runs an extraction, with the line -r -p -o X "D:\Bk\rep.cab"
                // "C:\\Rep\\Main\\".
                Compress(cmd, strActionDirectory, strBackupFile, cmdArgs);

                // Success is judged by the restored metadata file existing in the target folder.
                if (File.Exists(WrapPath(strmdbPath) + "evdavia.svd") == true)
                {
                    return true;
                }
                else
                {
                    throw new Exception("" + "The restore was unsuccessful. " + System.Environment.NewLine +  System.Environment.NewLine +  "Please ensure that no one is currently logged in and holding the MetaData open and then try again.");
                }
                
            }
            catch (Exception ex)
            {
                throw new Exception("An error occurred attempting to perform the backup. The error was: " + System.Environment.NewLine + 
                    System.Environment.NewLine + ex.Message);
            }
        }

        /// <summary>
        /// Appends a backslash unless the path already ends with one: C:\Rep gives C:\Rep\, and
        /// C:\Rep\ stays as it is. A null path throws NullReferenceException.
        /// </summary>
        public static string WrapPath(string Path)
        {

            if (!Path.EndsWith(@"\"))
                Path += @"\";
            return Path;
        }

        /// <summary>
        /// Runs the tool, turns its exit code into an error message, and throws when that message
        /// is not empty; otherwise it returns true.
        /// </summary>
        private static bool Compress(string CompressEXE, string ToCompress, string CompressedFile, string Switches)
        {

            string strResult = null;

            bool MultipleFilesCanBeCompressed = true;
            string cmdPath = null;

            // The tool is checked here as well, so a direct call with a wrong path fails before
            // any process is started.
            if (File.Exists(CompressEXE) == false)
            {
                throw new Exception("The file [" + CompressEXE + "] does not exist.");
            }

            // The switches come first, then the quoted cabinet file, then ToCompress, which
            // callers pass already quoted.
            string cmdLine = Switches + "\"" + CompressedFile + "\" " + ToCompress;

            int ProcessID = 0;
            //Open the required process
            cmdPath = CompressEXE;
            // ShellAndWait returns the tool's exit code, which is stored in ProcessID.
            ProcessID = ShellAndWait(cmdPath, cmdLine);

            //Evaluate the exit code to determine the result.
            // Values will be cabinet error codes returned by executing cabarc.exe.

            if (MultipleFilesCanBeCompressed)
            {
                // MultipleFilesCanBeCompressed is set to true above, so this switch is the one
                // used. Exit code 1 gives "Unknown error.", while 0, 2 and every other code leave
                // strResult empty, and Compress returns true.
                switch (ProcessID)
                {
                    case 1:
                        strResult = "Unknown error.";
                        break;
                    case 2:
                        strResult = "";
                        break;
                    default:
                        strResult = "";
                        break;
                }
            }
            else
            {
                switch (ProcessID)
                {
                    case -1:
                        strResult = "Can't open input file.";
                        break;
                    case 1:
                        strResult = "No files specified.";
                        break;
                    default:
                        strResult = "Unknown error.";
                        break;
                }
            }

            // An empty strResult means success. The message names CompressEXE and cmdPath, which
            // both hold the executable path, so the arguments do not appear in it.
            if (strResult.Length > 0)
            {
                strResult = CompressEXE + " Error: " + strResult + System.Environment.NewLine + "  The command specified was " + cmdPath;
                throw new Exception(strResult);
            }
            else
            {
                return true;
            }
        }
        /// <summary>
        /// Starts the tool with a hidden window, blocks the calling thread until the tool exits,
        /// then returns its exit code.
        /// </summary>
        private static int ShellAndWait(string cmd, string args)
        {
            Process p = new Process { StartInfo = { FileName = cmd, Arguments = args, WindowStyle = ProcessWindowStyle.Hidden } };
            p.Start();
            p.WaitForExit();
            return p.ExitCode;
        }
        #endregion
    }
}

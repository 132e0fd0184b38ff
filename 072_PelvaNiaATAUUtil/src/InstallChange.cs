/*
 * Moves an installed Windows Installer product to a new folder and reinstalls it there, with
 * registry helpers for finding the product. MoveTo converts the product code to the packed form
 * used under the installer's UserData key and reads the cached package path and current install
 * location. It then moves the folder, copies the package to a temp folder, and runs msiexec to
 * uninstall and then reinstall with INSTALLDIR set. Every failure inside MoveTo, thrown exceptions
 * included, comes back as false.
 */
using System;
using System.Diagnostics;
using System.IO;

using Microsoft.Win32;

using NLog;

namespace PelvaNia.AT_AU.Util
{
    public class InstallChange
    {
        private static Logger logger = LogManager.GetCurrentClassLogger();

        /// <summary>
        /// Returns true when the product was moved and reinstalled, or already sits at installdir.
        /// Returns false for an invalid code, a product with no cached package, a failing msiexec
        /// exit code or any exception.
        /// </summary>
        public static bool MoveTo(string productcode, string installdir)
        {
            logger.Trace("Preparing to move install with product code {0} to {1}", productcode, installdir);
            try
            {
                Guid productguid;
                // Checks the format only. guidTransform still receives the original string and
                // strips its braces and dashes itself.
                if (!Guid.TryParse(productcode, out productguid))
                {
                    logger.Trace("{0} is not a valid product code.", productcode);
                    return false;
                }

                string msipath = InstallChange.GetLocalInstallPackage(productcode);
                logger.Trace("msipath={0}", msipath);
                if (!string.IsNullOrEmpty(msipath))
                {
                    string installlocation = InstallChange.GetInstallLocation(productcode);
                    // The comparison ignores case, so C:\App\ and c:\app count as equal and
                    // nothing is moved or reinstalled.
                    if (!InstallChange.PathsAreEqual(installdir, installlocation))
                    {
                        logger.Trace("Moving {0} to {1}", installdir, installlocation);
                        // The existing files move from the recorded location to installdir before
                        // any uninstall runs.
                        Directory.Move(installlocation, installdir);

                        string fileName = Path.GetFileName(msipath);
                        string tempdir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), @"TempData");
                        logger.Trace("Creating Directory {0}", tempdir);
                        // The cached package is copied out before the uninstall so the later /i
                        // step still has a package to install from. The copy overwrites an older
                        // file of the same name.
                        Directory.CreateDirectory(tempdir);
                        string filePath = Path.Combine(tempdir, fileName);

                        logger.Debug("Copying File {0} to {1}", msipath, tempdir);

                        File.Copy(msipath, filePath, true);

                        string msiexec = string.Format("\"{0}\"", Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), @"msiexec.exe"));

                        string parms = string.Format(@"/x {0} /qn", productcode);
                        logger.Trace("Launching {0} {1}", msiexec, parms);
                        Process process;
                        bool succeeded = true;
                        process = Process.Start(msiexec, parms);
                        process.WaitForExit(300000);
                        // Each msiexec run gets at most 300000 ms (five minutes). A run still
                        // going after that is killed and succeeded stays true, and a killed
                        // uninstall skips the reinstall. Exit codes 0, 3010 and 1641 count as
                        // success.
                        if (!process.HasExited)
                        {
                            logger.Trace("Killing Hung Process");
                            process.Kill();
                        }
                        else if (process.ExitCode != 0 && process.ExitCode != 3010 && process.ExitCode != 1641)
                        {
                            logger.Trace("Uninstall failed with exit code {0}", process.ExitCode);
                            succeeded = false;
                        }
                        else
                        {
                            // The package path and target folder are quoted so paths with spaces
                            // stay single arguments. CreateDirectory does nothing if the move
                            // already created the folder.
                            parms = string.Format(@"/i ""{0}"" INSTALLDIR=""{1}"" /qn", filePath, installdir);
                            Directory.CreateDirectory(installdir);
                            logger.Trace("Launching {0} {1}", msiexec, parms);

                            process = Process.Start(msiexec, parms);
                            logger.Trace("Install Launched");
                            process.WaitForExit(300000);
                            if (!process.HasExited)
                            {
                                logger.Trace("Killing Hung Process");
                                process.Kill();
                            }
                            else if (process.ExitCode != 0 && process.ExitCode != 3010 && process.ExitCode != 1641)
                            {
                                logger.Trace("Install failed with exit code {0}", process.ExitCode);
                                succeeded = false;
                            }
                            logger.Trace("Install Ended");
                        }

                        // Cleanup runs whether the msiexec steps succeeded or not. The
                        // non-recursive Directory.Delete throws if TempData holds other files, and
                        // the catch then returns false even after a good reinstall.
                        logger.Trace("Cleaning up {0}", filePath);
                        File.Delete(filePath);
                        logger.Trace("Cleaning up {0}", tempdir);
                        Directory.Delete(tempdir);
                        return succeeded;
                    }
                    else
                    {
                        logger.Trace("Paths were equal nothing to do");
                        return true;
                    }
                }
                else
                {
                    logger.Trace("{0} was not installed.", productcode);
                    return false;
                }
            }
            catch (Exception ex)
            {
                logger.Trace("MoveTo: {0}", ex);
                return false;
            }
        }

        /// <summary>
        /// Both arguments must be non-empty: reading the last character of an empty string throws,
        /// and null throws too.
        /// </summary>
        public static bool PathsAreEqual( string absolutePath1, string absolutePath2 )
        {
            char lastChar = absolutePath1[absolutePath1.Length - 1];
            // A trailing separator is dropped via GetDirectoryName without resolving the rest, so
            // C:\App\ becomes C:\App. Otherwise GetFullPath resolves the path against the current
            // directory.
            if (lastChar == Path.DirectorySeparatorChar || lastChar == Path.AltDirectorySeparatorChar)
            {
                absolutePath1 = Path.GetDirectoryName(absolutePath1);
            }
            else
            {
                absolutePath1 = Path.GetFullPath(absolutePath1);
            }

            lastChar = absolutePath2[absolutePath2.Length - 1];
            if (lastChar == Path.DirectorySeparatorChar || lastChar == Path.AltDirectorySeparatorChar)
            {
                absolutePath2 = Path.GetDirectoryName(absolutePath2);
            }
            else
            {
                absolutePath2 = Path.GetFullPath(absolutePath2);
            }

            // The final comparison ignores case and follows the current culture's rules.
            return ( string.Compare( absolutePath1, absolutePath2, true ) == 0 );
        }

        public static string RegRead(Microsoft.Win32.RegistryHive reghive, string subkey, string value, string defaultvalue = null)
        {
            // The cast throws InvalidCastException when the value exists but is not a string, such
            // as a DWORD.
            return (string)ReadRegistryValue(reghive, subkey, value, defaultvalue);
        }

        /// <summary>
        /// defaultvalue comes back both when the key is absent and when the value name is missing
        /// inside it.
        /// </summary>
        public static object ReadRegistryValue(Microsoft.Win32.RegistryHive reghive, string subkey, string value, object defaultvalue = null)
        {
            var val_data = (object)defaultvalue;

            Microsoft.Win32.RegistryKey reg_key = InstallChange.GetRegistryKey(reghive, subkey);
            if (reg_key != null)
            {
                val_data = reg_key.GetValue(value, defaultvalue);
            }
            return val_data;
        }

        public static Microsoft.Win32.RegistryKey GetRegistryKey(Microsoft.Win32.RegistryHive reghive, string strsubkey)
        {

            // On a 64-bit OS the 64-bit view is searched first, and the 32-bit view only when the
            // subkey is missing there. A 32-bit OS uses only the 32-bit view. Null means no view
            // had the subkey.
            if (Environment.Is64BitOperatingSystem)
            {
                var baseKey64 = Microsoft.Win32.RegistryKey.OpenBaseKey(reghive, Microsoft.Win32.RegistryView.Registry64);
                if (baseKey64 != null)
                {
                    var key64 = baseKey64.OpenSubKey(strsubkey);
                    if (key64 != null)
                    {
                        return key64;
                    }
                    else
                    {
                        baseKey64.Close();

                        var baseKey32 = Microsoft.Win32.RegistryKey.OpenBaseKey(reghive, Microsoft.Win32.RegistryView.Registry32);
                        if (baseKey32 != null)
                        {
                            var key32 = baseKey32.OpenSubKey(strsubkey);
                            if (key32 != null)
                            {
                                return key32;
                            }
                        }
                    }
                }
            }
            else
            {
                var baseKey32 = Microsoft.Win32.RegistryKey.OpenBaseKey(reghive, Microsoft.Win32.RegistryView.Registry32);
                if (baseKey32 != null)
                {
                    var key32 = baseKey32.OpenSubKey(strsubkey);
                    if (key32 != null)
                    {
                        return key32;
                    }
                }
            }
            return null;
        }

        public static string GetLocalInstallPackage(string productcode)
        {
            // Both lookups read the product's InstallProperties key under the S-1-5-18 branch of
            // the installer's UserData, addressed by the packed code.
            string strsubkey = string.Format(@"SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Products\{0}\InstallProperties", guidTransform(productcode));
            return InstallChange.RegRead(Microsoft.Win32.RegistryHive.LocalMachine, strsubkey, "LocalPackage");
        }
        public static string GetInstallLocation(string productcode)
        {
            string strsubkey = string.Format(@"SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Products\{0}\InstallProperties", guidTransform(productcode));
            return (string)InstallChange.RegRead(Microsoft.Win32.RegistryHive.LocalMachine, strsubkey, "InstallLocation");
        }

        /// <summary>
        /// Takes a GUID "{FD2D164B-968B-11DE-0000-02034A38943F}" and translates it to the
        /// packed installer form "B461D2DFB869ED1100002030A48349F3"
        /// 
        /// </summary>
        /// <param name="gin"></param>
        /// <returns></returns>
        private static string guidTransform(string gin)
        {
            // The input needs 32 hex digits once dashes and braces are removed; fewer make
            // Substring throw.
            gin = gin.Replace(@"-", string.Empty);
            gin = gin.Trim(new char[] { '{', '}' });

            //eight chars
            string g1 = gin.Substring(7, 1) + gin.Substring(6, 1) + gin.Substring(5, 1) + gin.Substring(4, 1) + gin.Substring(3, 1) + gin.Substring(2, 1) + gin.Substring(1, 1) + gin.Substring(0, 1);

            //4 chars
            string g2 = gin.Substring(11, 1) + gin.Substring(10, 1) + gin.Substring(9, 1) + gin.Substring(8, 1);

            //4 chars
            string g3 = gin.Substring(15, 1) + gin.Substring(14, 1) + gin.Substring(13, 1) + gin.Substring(12, 1);

            //4chars
            string g4 = gin.Substring(17, 1) + gin.Substring(16, 1) + gin.Substring(19, 1) + gin.Substring(18, 1);

            //12chars
            string g5 = gin.Substring(21, 1) + gin.Substring(20, 1) + gin.Substring(23, 1) + gin.Substring(22, 1) + gin.Substring(25, 1) +
                        gin.Substring(24, 1) + gin.Substring(27, 1) + gin.Substring(26, 1) + gin.Substring(29, 1) + gin.Substring(28, 1) +
                        gin.Substring(31, 1) + gin.Substring(30, 1);

            // The first three groups (8, 4 and 4 digits) are reversed whole, so 12345678 becomes
            // 87654321. The last 16 digits are swapped in pairs, so 0A1B becomes A0B1.
            return g1 + g2 + g3 + g4 + g5;
        }

    }
}

/*
 * Shared string and folder helpers used by backup, restore and repository copying: splitting the
 * folder from a file path, reversing a string, copying a folder tree and emptying a folder.
 */
using System;
using System.Text;
using System.IO;


namespace Evdavia.NET
{
    internal abstract class CommonRoutines
    {
        /// <summary>
        /// Returns everything up to and including the last backslash. D:\Bk\rep.cab reversed is
        /// bac.per\kB\:D, whose first backslash is at index 7; reversing the tail from there gives
        /// D:\Bk\. A path with no backslash, or with one only at the end, yields an empty string.
        /// </summary>
        public static string StripPathFromFile(string FullPath)
        {
            int intPos = 0;
            string strFilePath = null;
            strFilePath = StrReverse(FullPath);
            intPos = strFilePath.IndexOf("\\");

            if (intPos > 0)
            {
                strFilePath = strFilePath.Substring(intPos);
                strFilePath = StrReverse(strFilePath);
            }
            else
            {
                strFilePath = "";
            }
            return strFilePath;
        }

        /// <summary>
        /// Builds the reversed string one character at a time; an empty string gives an empty
        /// result.
        /// </summary>
        public static string StrReverse(string Data)
        {

            string strData = Data;
            StringBuilder sb = new StringBuilder();

            for (int i = strData.Length - 1; i >= 0; --i)
            {
                sb.Append(strData.Substring(i, 1));
            }

            return sb.ToString();

        }

        /// <summary>
        /// Creates the target if it is missing, copies each file with overwrite, then recurses into
        /// each subfolder, so target files with the same name are replaced and other files are
        /// kept.
        /// </summary>
        public static void CopyAll(DirectoryInfo source, DirectoryInfo target)
        {
            if (!Directory.Exists(target.FullName))
            {
                Directory.CreateDirectory(target.FullName);
            }

            // Copy each file into it's new directory.
            foreach (FileInfo fi in source.GetFiles())
            {
                fi.CopyTo(Path.Combine(target.ToString(), fi.Name), true);
            }

            // Copy each subdirectory using recursion.
            foreach (DirectoryInfo diSourceSubDir in source.GetDirectories())
            {
                DirectoryInfo nextTargetSubDir = target.CreateSubdirectory(diSourceSubDir.Name);
                CommonRoutines.CopyAll(diSourceSubDir, nextTargetSubDir);
            }
        }

        /// <summary>
        /// Deletes files and then subfolders, recursively, but keeps Path itself; it returns true
        /// once anything is deleted, so a missing or empty folder gives false.
        /// </summary>
        public static bool DeleteDirectoryContents(string Path)
        {
            bool bSuccess = false;
            if (Directory.Exists(Path) == true)
            {
                string[] Files = Directory.GetFiles(Path);
                string[] ChildDirectories = Directory.GetDirectories(Path);
                foreach (string FileName in Files)
                {
                    File.Delete(FileName);
                    bSuccess = true;
                }
                foreach (string DirName in ChildDirectories)
                {
                    Directory.Delete(DirName, true);
                    bSuccess = true;
                }
            }
            return bSuccess;
        }
    }
}

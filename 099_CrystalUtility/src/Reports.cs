/*
 * Searches a directory tree for report files, opens each one as a compound file with OpenMcdf, and
 * pulls a Unicode text slice out of the first stream whose name contains SummaryInformation.
 * GetFileKeywords runs the per-file loop and calls ScanForPattern twice per stream: once to find
 * where the slice starts (Pattern1) and once, from that point on, to find where it ends
 * (Pattern2). A file where no slice is found still gets an entry with empty Keywords, while files
 * that fail to open or read are left out.
 */
using OpenMcdf;
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace Crystal.Utility
{
    public static class Reports
    {
        private static readonly byte[] Pattern1 = new byte[] { 67, 0, 111, 0, 110, 0, 118, 0, 101, 0, 114, 0, 116, 0, 101, 0, 100, 0, 32, 0, 116, 0, 111, 0 };

        private static readonly byte[] Pattern2 = new byte[3];

        /// <summary>
        /// Returns the index of the first full match of pattern at or after offset. It returns -1
        /// for a null or empty pattern, a null buffer, too little room, or no match.
        /// </summary>
        private static int ScanForPattern(byte[] buffer, int offset, byte[] pattern)
        {
            if (pattern == null || pattern.Length == 0)
                return -1;
            if (buffer == null || buffer.Length - offset < pattern.Length)
                return -1;
            // The upper bound keeps every inner read inside the buffer. For example, with a buffer
            // of length 10 and a pattern of length 3, candidate starts run from 0 to 7.
            for (int outerIndex = offset; outerIndex <= buffer.Length - pattern.Length; ++outerIndex)
            {
                bool match = true;
                for (int innerIndex = 0; innerIndex < pattern.Length; ++innerIndex)
                {
                    if (buffer[outerIndex + innerIndex] != pattern[innerIndex])
                    {
                        match = false;
                        break;
                    }
                }

                if (match)
                    return outerIndex;
            }

            return -1;
        }

        private const string ReportPattern = "*.rpt";

        private const string Summary = "SummaryInformation";

        public static IList<FileKeywords> GetFileKeywords(string path)
        {
            if (String.IsNullOrEmpty(path))
                throw new ArgumentNullException("path");
            if (!Directory.Exists(path))
                throw new DirectoryNotFoundException(path);
            // Searches all subdirectories, so reports in nested folders are included too.
            var files = Directory.EnumerateFiles(path, Reports.ReportPattern, SearchOption.AllDirectories);

            List<FileKeywords> results = new List<FileKeywords>();
            bool Found = false;
            
            foreach (string file in files)
            {
                try
                {
                    using (FileStream fileStream = new FileStream(file, FileMode.Open, FileAccess.Read))
                    using (RootStorage compoundFile = RootStorage.Open(fileStream, StorageModeFlags.None))
                    {
                        // Found is reset for each file, so a hit in an earlier file cannot stop
                        // the empty entry from being added for this one.
                        Found = false;

                        foreach (EntryInfo target in compoundFile.EnumerateEntries())
                        {
                            // Once a slice has been taken, no later stream in the same file is
                            // read.
                            if (Found == true) break;

                            if (target.Type != EntryType.Stream)
                                continue;

                            // This is a substring test, so a name with extra characters around
                            // SummaryInformation also matches.
                            if (!target.Name.Contains(Reports.Summary))
                                continue;

                            var streamBytes = new byte[target.Length];
                            using (CfbStream stream = compoundFile.OpenStream(target.Name))
                                stream.Read(streamBytes, 0, streamBytes.Length);
                            // If Pattern1 is absent, start is -1 and the second search is skipped.
                            int start = Reports.ScanForPattern(streamBytes, 0, Reports.Pattern1);
                            // The second search starts at the first match. Requiring end > start
                            // rejects a hit at the same offset.
                            int end = (start >= 0) ? Reports.ScanForPattern(streamBytes, start, Reports.Pattern2) : -1;
                            if (start >= 0 && end > start)
                            {
                                // end is moved one byte forward so the copied slice also keeps
                                // the first byte of the Pattern2 match. The array length is end -
                                // start after that increment.
                                byte[] noteBytes = new byte[(end = (end + 1)) - start];
                                // Worked example: with start 40 and end 90, end becomes 91 and 51
                                // bytes are copied from offset 40.
                                Array.Copy(streamBytes, start, noteBytes, 0, end - start);
                                // Encoding.Unicode decodes the bytes as UTF-16 little-endian.
                                string keywords = Encoding.Unicode.GetString(noteBytes);
                                results.Add(new FileKeywords() { FileName = file, Keywords = keywords });
                                Found = true;
                            }

                        }

                        if (!Found)
                        {
                            results.Add(new FileKeywords() { FileName = file, Keywords = String.Empty });
                        }
                    }
                }
                catch
                {
                    // Any exception for this file, including one from opening it, drops the file
                    // from the results.
                    continue;
                }
            }


            return results;
        }
    }
}

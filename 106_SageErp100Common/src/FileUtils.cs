using log4net;
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;

namespace Sage.Erp100.Common
{
    /// <summary>
    /// Utility functions for files.
    /// </summary>
    public static class FileUtils
    {
        /// <summary>
        /// HRESULT of a sharing violation.
        /// </summary>
        private const int ErrShareViolation = -2147024864;

        /// <summary>
        /// Default retry count with the backoff below for failed file operations.
        /// </summary>
        public const int MaxRetries = 5;

        /// <summary>
        /// Default base backoff time (multiplies by two each attempt).
        /// </summary>
        public const int MinBackoff = 100; // milliseconds

        /// <summary>
        /// Instance of logger. Note a null instance is allowed and a valid one just for debugging.
        /// </summary>
        public static ILog Logger { get; set; }

        /// <summary>
        /// Load a simple file containing property lines.
        /// </summary>
        /// <param name="fileName">
        /// The file to load. Comments are starting with either '#' or ';'.
        /// </param>
        /// <param name="fileData">
        /// The key value pairs parsed within the file.
        /// </param>
        public static void LoadPropertiesFromFile(string fileName, out Dictionary<string, string> fileData)
        {
            var data = new Dictionary<string, string>();

            try
            {
                // The name is always combined with the launcher folder; a rooted fileName replaces
                // that folder under Path.Combine.
                using (var reader = new StreamReader(new FileStream(Path.Combine(PathingUtils.Launcher, fileName), FileMode.Open, FileAccess.Read)))
                {
                    while (!reader.EndOfStream)
                    {
                        var line = reader.ReadLine();

                        if (string.IsNullOrEmpty(line)) continue;
                        if (line.StartsWith(";")) continue;
                        if (line.StartsWith("#")) continue;
                        if (!line.Contains("=")) continue;

                        var index = line.IndexOf('=');
                        // Keys are trimmed and lower-cased, so lookups must use lower case. The
                        // value keeps any further '=' characters, so "a=b=c" gives key "a" and
                        // value "b=c".
                        var key = line.Substring(0, index).Trim().ToLower();
                        var value = line.Substring(index + 1).Trim();

                        // A duplicate key keeps the last value found in the file.
                        data[key] = value;
                    }
                }
            }
            catch (Exception)
            {
                // Any failure, including a missing file, yields an empty dictionary and never an
                // exception or a partial result.
                data.Clear();
            }

            fileData = data;
        }

        /// <summary>
        /// Reads a file with additional retry support if allowed and necessary.
        /// </summary>
        /// <param name="fileName">
        /// Fully qualified path of the file to open for read.
        /// </param>
        /// <param name="retries">
        /// Number of attempts to retry on sharing violation (ERR_SHAREVIOLATION).
        /// </param>
        /// <param name="backoff">
        /// Amount of time to backoff in milliseconds before trying again (backoff doubles for each attempt).
        /// </param>
        public static string ReadRetry(string fileName, int retries, int backoff)
        {
            if (string.IsNullOrEmpty(fileName)) throw new ArgumentNullException("fileName");
            // A missing file reads as empty text instead of throwing.
            if (!File.Exists(fileName)) return string.Empty;

            var backupRetries = retries;

            while (true)
            {
                try
                {
                    using (var stream = new StreamReader(fileName))
                    {
                        return stream.ReadToEnd();
                    }
                }
                catch (IOException e)
                {
                    // Only a sharing violation is retried, and the first attempt counts toward the
                    // limit. With retries 5 and backoff 100 there are at most 5 attempts and
                    // sleeps of 100, 200, 400 and 800 ms. A retries value of 0 or 1 means a single
                    // attempt.
                    if ((--retries <= 0) || (e.HResult != ErrShareViolation))
                    {
                        Logger?.Debug("ReadRetry", e);
                        throw;
                    }

                    Logger?.Debug(string.Format("Performing ReadRetry({0}) on '{1}'.", backupRetries - retries, fileName));
                    // This blocks the calling thread, so a UI thread freezes for the whole
                    // backoff.
                    Thread.Sleep(backoff);
                    backoff *= 2;
                }
            }
        }

        /// <summary>
        /// Writes a file with additional retry support if allowed and necessary.
        /// </summary>
        /// <param name="fileName">
        /// Fully qualified path of the file to open for write.
        /// </param>
        /// <param name="data">
        /// The data to store inside the file.
        /// </param>
        /// <param name="retries">
        /// Number of attempts to retry on sharing violation (ERR_SHAREVIOLATION).
        /// </param>
        /// <param name="backoff">
        /// Amount of time to backoff in milliseconds before trying again (backoff doubles for each attempt).
        /// </param>
        public static void WriteRetry(string fileName, string data, int retries, int backoff)
        {
            if (string.IsNullOrEmpty(fileName)) throw new ArgumentNullException("fileName");

            var backupRetries = retries;

            while (true)
            {
                try
                {
                    using (var stream = new StreamWriter(fileName, false))
                    {
                        stream.Write(data);
                    }

                    return;
                }
                catch (IOException e)
                {
                    // The retry rule is the same as in ReadRetry. The file is truncated on each
                    // attempt because append is false.
                    if ((--retries <= 0) || (e.HResult != ErrShareViolation))
                    {
                        Logger?.Debug("WriteRetry", e);
                        throw;
                    }

                    Logger?.Debug(string.Format("Performing WriteRetry({0}) on '{1}'.", backupRetries - retries, fileName));
                    Thread.Sleep(backoff);
                    backoff *= 2;
                }
            }
        }
    }
}

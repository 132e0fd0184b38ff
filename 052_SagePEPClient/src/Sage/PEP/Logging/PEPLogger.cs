using System;
using System.IO;
using System.Reflection;
using log4net;
using log4net.Appender;

namespace Sage.PEP.Logging
{
    /// <summary>
    /// The PEP logging utility
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public class PEPLogger
    {
        /// <summary>
        /// Log a fatal error
        /// </summary>
        /// <param name="appID"></param>
        /// <param name="msg"></param>
        public static void LogFatal(string appID, string msg)
        {
            // The level is checked first so the message is only formatted when it will be written.
            // For example, LogFatal("PEPData", "x") writes "[PEPData] x".
            if (log.IsFatalEnabled)
            {
                log.Fatal(String.Format("[{0}] {1}", appID, msg));
            }
        }

        /// <summary>
        /// Log an error
        /// </summary>
        /// <param name="appID"></param>
        /// <param name="msg"></param>
        public static void LogError(string appID, string msg)
        {
            if (log.IsErrorEnabled)
            {
                log.Error(String.Format("[{0}] {1}", appID, msg));
            }
        }

        /// <summary>
        /// Log a warning
        /// </summary>
        /// <param name="appID"></param>
        /// <param name="msg"></param>
        public static void LogWarning(string appID, string msg)
        {
            if (log.IsWarnEnabled)
            {
                log.Warn(String.Format("[{0}] {1}", appID, msg));
            }
        }

        /// <summary>
        /// Log informational
        /// </summary>
        /// <param name="appID"></param>
        /// <param name="msg"></param>
        public static void LogInfo(string appID, string msg)
        {
            if (log.IsInfoEnabled)
            {
                log.Info(String.Format("[{0}] {1}", appID, msg));
            }
        }

        /// <summary>
        /// Log debug information
        /// </summary>
        /// <param name="appID"></param>
        /// <param name="msg"></param>
        [System.Diagnostics.Conditional("DEBUG")]
        public static void LogDebug(string appID, string msg)
        {
            // Because of Conditional("DEBUG"), calls compiled without DEBUG are removed at the
            // call site. This then never runs, whatever the log4net level.
            if (log.IsDebugEnabled)
            {
                log.Debug(String.Format("[{0}] {1}", appID, msg));
            }
        }

        /// <summary>
        /// The log4net ILog
        /// </summary>
        private static ILog log = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);
    }

    /// <summary>
    /// File appender for logging
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public class PEPLogFileAppender : RollingFileAppender
    {
        /// <summary>
        /// Is configured flag
        /// </summary>
        private bool m_configured = false;

        /// <summary>
        /// The log location
        /// </summary>
        private string m_logPath = string.Empty;

        /// <summary>
        /// The output file for this appender
        /// </summary>
        public override string File
        {
            get { return base.File; }
            set
            {
                // The ini file is read only on the first assignment to File. The flag is set
                // before reading, so a failed read is not retried, and later assignments reuse
                // m_logPath.
                if (!m_configured)
                {
                    m_configured = true;
                    try
                    {
                        // pepconfig.ini is looked for in this assembly's folder, not in the
                        // working directory.
                        string path = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
                        StreamReader file = new StreamReader(Path.Combine(path, "pepconfig.ini"));
                        while (!file.EndOfStream)
                        {
                            string line = file.ReadLine();
                            // The first line starting with "PEPLogLocation", matched
                            // case-sensitively from column 0, wins. Substring(15) drops the key
                            // and its '=', so "PEPLogLocation= C:\Logs " gives "C:\Logs". A line
                            // shorter than 15 characters throws, is caught below and leaves the
                            // path empty.
                            if (line.StartsWith("PEPLogLocation"))
                            {
                                // Strip off "PEPLogLocation="
                                m_logPath = line.Substring(15).Trim();
                                break;
                            }
                        }
                    }
                    catch (Exception)
                    {
                        // we can't reasonably log anywhere, since we couldn't even find
                        // out where to put the log file
                        // Silently ignore the exception
                    }
                }

                // With no configured location, the value is used as given. Path.Combine also
                // returns value unchanged when it is already rooted.
                if (string.IsNullOrEmpty(m_logPath))
                {
                    base.File = value;
                }
                else
                {
                    base.File = System.IO.Path.Combine(m_logPath, value);
                }
            }
        }
    }
}

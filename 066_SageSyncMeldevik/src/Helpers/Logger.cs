/*
 * Appends timestamped, tab-separated lines to a log file named after the machine, with the path
 * relative to the process's current directory. The overloads all funnel into the four-argument
 * LogIt, which can first delete the file to start a fresh log. Logging failures never reach the
 * caller: delete errors are ignored and write errors go to Trace.
 */
using System;
using System.Diagnostics;
using System.Globalization;
using System.Text;
using System.IO;

namespace Sage.Sync.Meldevik.Helpers
{
    internal class Logger
    {
        #region Properties

        private string FileName { get; set; }

        #endregion Properties

        #region Constructors

        public Logger()
        {
            // On a machine named HOST1 the name becomes SPSSync_HOST1.log; with a blank machine
            // name it is SPSSync.log.
            StringBuilder strFileName = new StringBuilder("SPSSync");
            if (!string.IsNullOrWhiteSpace(Environment.MachineName))
            {
                strFileName.Append("_");
                strFileName.Append(Environment.MachineName);
            }
            strFileName.Append(".log");
            FileName = strFileName.ToString();
        }

        #endregion Constructors

        #region Members

        public void LogIt(string strCaller, bool clearLog = false)
        {
            LogIt(strCaller, String.Empty, clearLog);
        }

        public void LogIt(string strCaller, string strLogText, bool clearLog = false)
        {
            LogIt(strCaller, strLogText, String.Empty, clearLog);
        }

        public void LogIt(string strCaller, string strLogText, string strLogInfo, bool clearLog = false)
        {
            // Deleting before appending lets a caller start the log fresh; a failed delete just
            // keeps the old content.
            if (clearLog)
            {
                try
                {
                    System.IO.File.Delete(FileName);
                }
                catch
                {
                }
            }
            try
            {
                StringBuilder sb = new StringBuilder();
                // Invariant culture keeps a fixed year/month/day order with four fractional-second
                // digits on any locale.
                sb.AppendFormat("{0}\t{1}", DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss.ffff", CultureInfo.InvariantCulture), strCaller);
                // Blank text and info are left out, so a line can be just the timestamp, a tab and
                // the caller.
                if (!String.IsNullOrWhiteSpace(strLogText))
                {
                    sb.AppendFormat(" LOG: {0}", strLogText);
                }
                if (!String.IsNullOrWhiteSpace(strLogInfo))
                {
                    sb.AppendFormat(" INFO: {0}", strLogInfo);
                }
                sb.AppendLine();
                // AppendAllText creates the file if it is absent and opens and closes it for each
                // line.
                File.AppendAllText(FileName, sb.ToString());
            }
            catch (Exception e)
            {
                Trace.WriteLine(string.Format("Could not write to log. Error: {0}", e.Message), TraceLevel.Error.ToString());
            }
        }

        #endregion Members
    }
}

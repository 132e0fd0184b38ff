/*
 * Provides static logging helpers over one NLog logger, plus a line formatter for building
 * tab-indented text reports.
 */
using System;
using System.Text;
using NLog;

namespace PelvaNia.AT_AU.Util
{
    public class MyOutput
    {
        private static Logger logger = LogManager.GetCurrentClassLogger();

        /// <summary>
        /// Adds nothing when value is null or empty. Otherwise it appends a line such as tab,
        /// 'Port:', tab, '80' for name 'Port' and value '80'.
        /// </summary>
        public static void Appendline(StringBuilder text, string name, string value)
        {
            if (!String.IsNullOrEmpty(value))
            {
                value.Trim();
                if (!String.IsNullOrEmpty(value))
                {
                    text.AppendLine("\t" + name + ":\t" + value);
                }
            }
        }

        public static void LogException(Exception ex, string functionName, string extrainfo = "")
        {
            // The fourth placeholder receives the stack trace of ex itself, so ex must not be
            // null.
            logger.Error("{0} : {1} \r\nMessage: \r\n{2}\r\n\r\nInnerException:\r\n{3}", functionName, extrainfo, ex.Message, ex.StackTrace);
        }

        public static void LogBegin(string functionName,string extrainfo="")
        {
            // LogBegin and LogEnd write at Trace level, so they appear only when that level is
            // enabled.
            logger.Trace("{0}: BEGIN : {1}", functionName, extrainfo);
        }
        public static void LogEnd(string functionName, string extrainfo = "")
        {
            logger.Trace("{0}: END : {1}", functionName, extrainfo);
        }
    }
}

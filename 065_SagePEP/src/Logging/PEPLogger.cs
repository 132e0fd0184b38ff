/*
 * Wraps one log4net logger in static methods that prefix every message with an application tag in
 * square brackets. The tag is process-wide, so SetApplicationID should run before logging, or
 * entries show the default tag. Each method checks its level flag before formatting, which skips
 * string building when that level is off.
 */
using System;
using System.Reflection;
using log4net;

namespace Sage.PEP.Logging
{
    /// <summary>
    /// Kept out of COM type exposure even if the assembly itself is COM-visible.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    internal class PEPLogger
    {
        private static ILog log = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);
        private static string m_appID = "AppID Unset";
        /// <summary>
        /// Null or empty IDs are ignored, leaving the previous tag in place.
        /// </summary>
        internal static void SetApplicationID(string id)
        {
            if (!string.IsNullOrEmpty(id))
            {
                m_appID = id;
            }
        }

        internal static void LogFatal(string msg)
        {
            if (log.IsFatalEnabled)
            {
                log.Fatal(string.Format("[{0}] {1}", m_appID, msg));
            }
        }

        internal static void LogError(string msg)
        {
            if (log.IsErrorEnabled)
            {
                log.Error(string.Format("[{0}] {1}", m_appID, msg));
            }
        }

        /// <summary>
        /// Writes only the exception message, not its stack trace or inner exceptions.
        /// </summary>
        internal static void LogError(System.Exception ex)
        {
            if (log.IsErrorEnabled)
            {
                log.Error(string.Format("[{0}] {1}", m_appID, ex.Message));
            }
        }


        internal static void LogWarning(string msg)
        {
            if (log.IsWarnEnabled)
            {
                log.Warn(string.Format("[{0}] {1}", m_appID, msg));
            }
        }

        internal static void LogInfo(string msg)
        {
            if (log.IsInfoEnabled)
            {
                log.Info(string.Format("[{0}] {1}", m_appID, msg));
            }
        }

        /// <summary>
        /// In builds without the DEBUG symbol the compiler drops calls to this method, along with
        /// evaluation of their arguments.
        /// </summary>
        [System.Diagnostics.Conditional("DEBUG")]
        internal static void LogDebug(string msg)
        {
            if (log.IsDebugEnabled)
            {
                log.Debug(string.Format("[{0}] {1}", m_appID, msg));
            }
        }
    }
}

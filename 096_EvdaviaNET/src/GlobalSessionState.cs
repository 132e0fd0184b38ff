/*
 * Holds process-wide session settings in static fields shared by every caller, such as the tenant,
 * culture, system user and session variables that Report.Run copies into its launcher. Values last
 * until they are overwritten or until PurgeState puts every field back to its initial default. The
 * path helpers build file locations from CorePath when it is set, and from the directory of the
 * running assembly otherwise.
 */
using System.Reflection;
using System.Collections.Generic;
using Evdavia.NET.Integration.Interfaces;

namespace Evdavia.NET
{
    internal static class GlobalSessionState
    {
        private static string _CorePath = "";
        private static string _CultureCode = "";
        private static string _TenantCode = "";
        private static string _SystemUser = "";
        private static string _SystemUserPassword = "";
        private static int _UserLevel = -1;
        private static string _ReportMaintenanceLevel = "";
        private static string _ReportUpdatePath = "";
        /// <summary>
        /// Stays null until assigned; readers such as Report.Run check for null before they iterate
        /// it.
        /// </summary>
        private static Dictionary<string, ISessionVariable> _SessionVariables = null;
        /// <summary>
        /// Starts true and PurgeState sets it back to true, so after a purge a rebuild is always
        /// pending.
        /// </summary>
        private static bool _RebuildConnectionStringRequired = true;

        public static string CorePath
        {
            get { return _CorePath; }
            set { _CorePath = value; }
        }
        public static string CultureCode
        {
            get { return _CultureCode; }
            set { _CultureCode = value; }
        }
        public static string TenantCode
        {
            get { return _TenantCode; }
            set { _TenantCode = value; }
        }
        public static string SystemUser
        {
            get { return _SystemUser; }
            set { _SystemUser = value; }
        }
        public static string SystemUserPassword
        {
            get { return _SystemUserPassword; }
            set { _SystemUserPassword = value; }
        }
        public static int UserLevel
        {
            get { return _UserLevel; }
            set { _UserLevel = value; }
        }
        public static string ReportMaintenanceLevel
        {
            get { return _ReportMaintenanceLevel; }
            set { _ReportMaintenanceLevel = value; }
        }
        public static string ReportUpdatePath
        {
            get { return _ReportUpdatePath; }
            set { _ReportUpdatePath = value; }
        }
        public static Dictionary<string, ISessionVariable> SessionVariables
        {
            get { return _SessionVariables; }
            set { _SessionVariables = value; }
        }
        public static bool RebuildConnectionStringRequired
        {
            get { return _RebuildConnectionStringRequired; }
            set { _RebuildConnectionStringRequired = value; }
        }

        public static void PurgeState()
        {
            _SessionVariables = null;
            _CorePath = "";
            _CultureCode = "";
            _TenantCode = "";
            _SystemUser = "";
            _SystemUserPassword = "";
            _RebuildConnectionStringRequired = true;
            _ReportUpdatePath = "";
            _UserLevel = -1;
            _ReportMaintenanceLevel = "";
        }

        public static string ExecutingPath()
        {
            string path = System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName().CodeBase).Replace("file:\\", "");
            // Where / separates folders the URI leaves file: before the path.
            return path.StartsWith("file:/") ? path.Substring(5) : path;
        }
        public static string ExpandFilePath()
        {
            string strExpFileSource;
            // An empty CorePath means it is unset, so the assembly directory is used in its place.
            if (CorePath == "")
                strExpFileSource = ExecutingPath();
            else
                strExpFileSource = CorePath;
            // No trailing separator is added here, unlike ReportUpdateFilePath; with CorePath
            // D:\Core the result is D:\Core\UR\expand.exe.
            strExpFileSource = strExpFileSource + "\\UR\\expand.exe";
            return strExpFileSource;
        }
        public static string ReportUpdateFilePath()
        {
            string strExpFileSource;
            //Set up the source path
            if (ReportUpdatePath == "")
            {
                if (CorePath == "")
                    strExpFileSource = ExecutingPath();
                else
                    strExpFileSource = CorePath;
                // With CorePath D:\Core this gives D:\Core\ReportUpdate\, which ends in a
                // separator so a file name can be appended directly.
                strExpFileSource = strExpFileSource + "\\ReportUpdate\\";
            }
            else
            {
                // A configured ReportUpdatePath is returned as it stands, with no ReportUpdate
                // folder appended and no trailing separator added.
                strExpFileSource = ReportUpdatePath;
            }
            return strExpFileSource;
        }

    }
}

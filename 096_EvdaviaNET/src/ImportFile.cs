/*
 * Describes one import file. The constructor asks the ObvoLor.PLRepOut type, loaded by reflection,
 * for the file's details and copies the returned array into properties by position, while Name
 * comes from the last part of the file path. An array shorter than fifteen entries leaves the
 * later properties unset, and numeric entries that are empty or null become 0. Exceptions from the
 * called method are rethrown unwrapped, and a garbage collection is forced after every
 * construction, whether it succeeded or failed.
 */
using System;
using Evdavia.NET.Interfaces;


namespace Evdavia.NET
{
    /// <summary>
    /// Summary description for ImportFile.
    /// </summary>
    public class ImportFile : EvdaviaObject, IImportFile, IEvdaviaObject
    {
        #region public instance
        /// <summary>
        /// Reads report details from the file through ObvoLor by reflection; the returned array may
        /// be shorter than fifteen entries and only fields it holds are set.
        /// </summary>
        public ImportFile(string File)
        {
            try
            {

                    // SharedReflectionRoutines creates a new instance for this call and passes the
                    // file path along with GlobalSessionState.ExpandFilePath(). The result must be
                    // an object array, or the cast throws.
                    object[] Info = (object[])SharedReflectionRoutines.CallNETObjectMethod("ObvoLor.PLRepOut, ObvoLor", "GetReportImportFileDetails", new object[] { File, GlobalSessionState.ExpandFilePath() });
                    FilePath = File;
                    this.Name = StripFileFromPath(File);
                    // Info[0] is read without a bound check, so an empty array throws here.
                    ReportName = Info[0]?.ToString();
                    // GetUpperBound(0) > n means index n+1 exists. A three-entry array has upper
                    // bound 2, so Revision and SourceContainer are set, while Company and
                    // everything after it keep their defaults.
                    if (Info.GetUpperBound(0) > 0)
                    {
                       // An empty string gives 0. A null entry makes the length test null rather
                       // than 0, and Convert.ToInt32 of a null string also returns 0. "12" gives
                       // 12, and non-digits throw FormatException.
                       Revision = (Info[1]?.ToString().Length == 0 ? 0 : Convert.ToInt32(Info[1]?.ToString()));
                    }
                    if (Info.GetUpperBound(0) > 1)
                    {
                        SourceContainer = Info[2]?.ToString();
                    }

                    if (Info.GetUpperBound(0) > 2)
                    {
                        Company = Info[3]?.ToString();
                    }
                    if (Info.GetUpperBound(0) > 3)
                    {
                        CreationDate = Info[4]?.ToString();
                    }
                    if (Info.GetUpperBound(0) > 4)
                    {
                        TemplateName = Info[5]?.ToString();
                    }
                    if (Info.GetUpperBound(0) > 5)
                    {
                        TemplateSize = (Info[6]?.ToString().Length == 0 ? 0 : Convert.ToInt32(Info[6]?.ToString()));
                    }
                    if (Info.GetUpperBound(0) > 6)
                    {
                        Checksum = Info[7]?.ToString();
                    }
                    if (Info.GetUpperBound(0) > 7)
                    {
                        OriginalConnection = Info[8]?.ToString();
                    }
                    if (Info.GetUpperBound(0) > 8)
                    {
                        OriginalConnectionType = Info[9]?.ToString();
                    }
                    if (Info.GetUpperBound(0) > 9)
                    {
                        ExportLibVersion = Info[10]?.ToString();
                    }
                    if (Info.GetUpperBound(0) > 10)
                    {
                        SystemType = Info[11]?.ToString();
                    }
                    if (Info.GetUpperBound(0) > 11)
                    {
                        ReportType = Info[12]?.ToString();
                    }
                    if (Info.GetUpperBound(0) > 12)
                    {
                        TargetConnection = Info[13]?.ToString();
                    }
                    if (Info.GetUpperBound(0) > 13)
                    {
                        TargetFolder = Info[14]?.ToString();
                    }
               
               
            }
            catch (Exception ex)
            {
                // Reflection wraps exceptions from the called method in a
                // TargetInvocationException, so the inner exception is rethrown to surface the
                // original error. Load failures from SharedReflectionRoutines have no inner
                // exception and pass through as they are.
                if (ex.InnerException != null)
                {
                    throw ex.InnerException;
                    
                    
                }
                else
                {
                    throw ex;
                }
            }
            finally
            {
                // Runs on success and on failure alike.
                GC.Collect();

            }
        }
        #region public properties

        public string Checksum
        {
            get;
            set;
        }
        public string Company
        {
            get;
            set;
        }
        public string CreationDate
        {
            get;
            set;
        }
        public string ExportLibVersion
        {
            get; set;
        }
        public string OriginalConnection
        {
            get; set;
        }
        public string OriginalConnectionType
        {
            get; set;
        }
        public string ReportName
        {
            get; set;
        }
        public string FilePath
        {
            get; set;
        }
        public string ReportType
        {
            get; set;
        }
        /// <summary>
        /// Convert.ToInt32 in the constructor throws OverflowException outside int range, so this
        /// property only receives values within int range from there.
        /// </summary>
        public long Revision
        {
            get; set;
        }
        public string SourceContainer
        {
            get; set;
        }
        public string SystemType
        {
            get; set;
        }
        public string TemplateName
        {
            get; set;
        }
        public long TemplateSize
        {
            get; set;
        }

        public string TargetFolder
        {
            get;
            set;
        }

        public string TargetConnection
        {
            get;
            set;
        }

        #endregion
        #endregion
        #region private Instance methods
        /// <summary>
        /// Extracts the filename alone from the FullPath parameter
        /// </summary>
        /// <param name="FullPath"></param>
        /// <returns></returns>
        private string StripFileFromPath(string FullPath)
        {
            string ret = null;
            string[] paths = null;

            // Splits on backslashes and returns the last piece, so C:\Upd\a.al_ gives a.al_. A
            // path with no backslash splits into one piece with upper bound 0, so null is returned
            // and Name stays null.
            paths = FullPath.Split('\\');

            if (paths.GetUpperBound(0) > 0)
            {
                ret = paths[paths.GetUpperBound(0)];
            }

            return ret;
        }



        #endregion
    }
}

/*
 * Models a stored report and the operations run against it. Its folder, repository and application
 * are found by walking Parent, which is either a Folder (itself under a Repository) or a
 * Repository directly. Parameters are read through the metadata library. Run sets up an Integrator
 * from GlobalSessionState and launches the report. LogRequest writes a row into the request table
 * and returns the highest request ID found afterwards. Delete removes the report through
 * ReportDeletions and then raises ReportDeleted.
 */
using Evdavia.NET.Interfaces;
using Evdavia.NET.InternalConnectivity;
using System;
using System.Collections;
using FENVELIN;
using System.Collections.Generic;
using Evdavia.NET.Integration.SDK;
using SMC=Evdavia.NET.Metadata;

namespace Evdavia.NET
{
	public class Report : EvdaviaObject, IReport
	{
        bool _reportDeleted;

        #region "Constructor"
        #endregion

        #region "Public Events"
        /// <summary>
        /// Raised only after ReportDeletions.DeleteReport returns, with the ID and name read before
        /// that call; if deletion throws, no handler runs.
        /// </summary>
        public event ReportDeletedEventHandler ReportDeleted;
        #endregion

        #region "Enumerations"
        public enum enumRptEntityGroups
        {
            eNone,
            eSourceContainer,
            eDisplay,
            eFilter,
            eParameter,
            eSort,
            eOutputTo,
            eAggFilter,
            eAggParameter,
            eUnionChildReport
        }
        #endregion

        #region "Public Delegates"
        public delegate void ReportDeletedEventHandler(int ID, string Name);
        #endregion

        #region "Public Properties"
        public string Description { get; set; }
        public string Code { get; set; }
        public string MuduleCode { get; set; }
        public string SystemCode { get; set; }
        public string Type { get; set; }
        public int Revision { get; set; }
        public bool ShowOnlyWhenNoRowMasking { get; set; }
        public bool Locked { get; set; }
        public string UnlockPassword { get; set; }
        public bool UnlockReportOnCopy { get; set; }
        #endregion
        #region "IReport Implementation"
        public IFolder Folder
        {
            get
            {
                if (Parent != null)
                {
                    if (Parent is Folder)
                    {
                        // A report directly under a repository has no folder, so Repository below
                        // falls back to checking Parent itself.
                        return (IFolder)Parent;
                    }
                    else if (Parent is Repository)
                    {
                        return null;
                    }
                    else
                    {
                        return null;
                    }
                }
                else
                {
                    return null;
                }
            }
        }
        public IApplication Application
        {
            get
            {
                if (Repository != null)
                {
                    return Repository.Application;
                }
                else
                {
                    return null;
                }
            }
        }
        public IRepository Repository
        {
            get
            {
                // The folder's repository is preferred; only a report with no folder may treat its
                // Parent as the repository.
                if (Folder != null)
                {
                    return Folder.Repository;
                }
                else if (Parent != null)
                {
                    if (Parent is Repository)
                    {
                        return (IRepository)Parent;
                    }
                    else
                    {
                        return null;
                    }
                }
                else
                {
                    return null;
                }
            }
        }
        public ParameterCollection Parameters
        {
            get
            {
                Application objApp = null;
                // Looks for the Application up to five levels above the report: a report under a
                // repository matches at Parent.Parent, and one under a folder matches at
                // Parent.Parent.Parent. A null ancestor reached before a match throws
                // NullReferenceException. If nothing matches, objApp stays null and the return
                // statement throws.
                if (Parent is Application)
                {
                    objApp = (Application)Parent;
                }
                else if (Parent.Parent is Application)
                {
                    objApp = (Application)Parent.Parent;
                }
                else if (Parent.Parent.Parent is Application)
                {
                    objApp = (Application)Parent.Parent.Parent;
                }
                else if (Parent.Parent.Parent.Parent is Application)
                {
                    objApp = (Application)Parent.Parent.Parent.Parent;
                }
                else if (Parent.Parent.Parent.Parent.Parent is Application)
                {
                    objApp = (Application)Parent.Parent.Parent.Parent.Parent;
                }
                return GetParameterObjectsViaMetadataDLL(this, objApp.CorePath);
            }
        }
        #endregion

        #region "Private Methods"

        private ParameterCollection GetParameterObjectsViaMetadataDLL(EvdaviaObject Parent, string CorePath)
        {
            ParameterCollection oParameters = new ParameterCollection();
            Parameter osParam = null;

            // Metadata is opened on the repository's connection string for the current tenant in
            // GlobalSessionState. The ID must parse as an integer, or int.Parse throws
            // FormatException.
            SMC.Metadata oMetadata = new SMC.Metadata(Connectivity.ConnectionString(RepositoryLocation.GetLocation(Parent)), GlobalSessionState.TenantCode);
            SMC.Report oReport = oMetadata.GetReport(int.Parse(Parent.ID));
            List<SMC.Report> oReports = new List<SMC.Report>();

            // A union report adds no parameters of its own. Its sub-reports' parameters are
            // collected in sub-report order without merging, so a name used in two sub-reports
            // appears twice.
            if (!oReport.IsUnionReport)
            {
                oReports.Add(oReport);
            }
            else
            {
                foreach (SMC.Report childReport in oReport.SubReports)
                    oReports.Add(childReport);
            }

            foreach (SMC.Report report in oReports)
            {
                foreach (SMC.ReportParameter oRP in report.Parameters)
                {
                    osParam = new Parameter();
                    osParam.Name = oRP.Name;
                    osParam.ID = oRP.ID.ToString();
                    osParam.DataType = oRP.FieldADODBDataType;
                    osParam.DefaultValue = oRP.DefaultValue;
                    // Every parameter is parented to the report passed in, even one taken from a
                    // sub-report, so its Report property points at the union report.
                    osParam.Parent = (IEvdaviaObject)Parent;
                    osParam.IsDateLookup = oRP.IsDateLookup;
                    osParam.HasLookup = oRP.HasLookup;
                    // A lookup uses the data connection of the report that holds the parameter,
                    // which for a union report is the sub-report and not the union itself.
                    osParam.SetLookupInfo(report.DataConnectionString, oRP.LookupSQL);
                    oParameters.Add(osParam);
                }
            }
            return oParameters;
        }

        private ParameterCollection GetParameterObjects(EvdaviaObject Parent, string CorePath)
        {
            ParameterCollection oCol = new ParameterCollection();
            Parameter oParam = null;

            // Columns are read by position from the SELECT in GetParametersCommand: index 0 is id
            // and index 2 is name.
            ArrayList oArr = GetParameters((EvdaviaObject)Parent, CorePath);
            foreach (object[] p in oArr)
            {
                oParam = new Parameter();
                oParam.Name = (string)p[2];
                oParam.ID = Convert.ToString(p[0]);
                oParam.Parent = (IEvdaviaObject)Parent;
                oCol.Add(oParam);
            }
            return oCol;
        }
        private ArrayList GetParameters(IEvdaviaObject caller, string CorePath)
        {
            string location = RepositoryLocation.GetLocation(caller);
            ArrayList oArr = null;
            CData oData = new CData(Connectivity.ConnectionString(location));
            // Only a Report caller is queried; for any other caller the method returns null, so
            // callers must pass a Report.
            if (caller is Report)
            {
                oArr = oData.GetDataArrayList(GetParametersCommand(Convert.ToInt32(caller.ID)));
            }
            else
            {
                oArr = null;
            }
            return oArr;
        }
        private string GetParametersCommand(int ReportID)
        {
            // Entity type 4 matches the position of eParameter in enumRptEntityGroups, where eNone
            // counts as 0.
            return "SELECT id, entity_id, name, sequence_id, operator_id FROM report_entity WHERE report_id = " + ReportID + " AND report_entity_type_id = 4";
        }
        #endregion

        #region "Public Methods"

        public int Run(params object[] ParameterValues)
        {
            int returnValue;
            DatabaseConnection objDBConn;
            Repository oRep;

            // This is null when the report has no repository ancestor. It is only dereferenced
            // below when Parent is a Repository, and in that case the cast succeeds.
            oRep = (Repository)Repository;

            Integrator oLaunch = new Integrator();

            //Load Library
            if (GlobalSessionState.CorePath.Length == 0)
            {
                // With no CorePath the parameterless overload is used; otherwise the library is
                // loaded from CorePath.
                oLaunch.LoadLicenseIntegrationLibrary();
            }
            else
            {
                oLaunch.LoadLicenseIntegrationLibrary(GlobalSessionState.CorePath);
            }
            //Set Up Credentials
            oLaunch.TenantCode = GlobalSessionState.TenantCode;
            oLaunch.SystemUser.User = GlobalSessionState.SystemUser;
            oLaunch.LanguageCode = GlobalSessionState.CultureCode;

            // User level and maintenance level are copied only when the loaded library reports
            // support for them, so the library has to be loaded before these checks run.
            if (oLaunch.Specifics.FeautrueSupport.UseUserLevelSecurityMode)
            {
                oLaunch.UserLevel = GlobalSessionState.UserLevel;
            }
            if (oLaunch.Specifics.FeautrueSupport.UseReportMaintenanceLevels)
            {
                oLaunch.ReportMaintenanceLevel = GlobalSessionState.ReportMaintenanceLevel;
            }
            if (GlobalSessionState.SessionVariables != null)
            {
                // Each value is cast to the concrete SessionVariable class, so a dictionary
                // holding some other ISessionVariable implementation throws InvalidCastException
                // here.
                foreach (Integration.Interfaces.SessionVariable S in GlobalSessionState.SessionVariables.Values)
                {
                    oLaunch.AddSessionVariable(S.Name, S.Value, S.VisibleAsSystemVariable);
                }
            }

            // Connection details are copied from the repository's AutoConnection only for a report
            // sitting directly under a repository; a report in a folder launches without them.
            if (Parent is Repository)
            {
                objDBConn = (DatabaseConnection)oRep.AutoConnection;
                oLaunch.DatabaseConnectionDetails.ConnectionType = objDBConn.ConnectionType;
                oLaunch.DatabaseConnectionDetails.Server = objDBConn.Server;
                oLaunch.DatabaseConnectionDetails.Catalog = objDBConn.Catalog;
                oLaunch.DatabaseConnectionDetails.UserName = objDBConn.User;
                oLaunch.DatabaseConnectionDetails.Password = objDBConn.Password;
            }

            // The ID must convert to Int64, and the launcher's return value is passed back
            // unchanged.
            returnValue = oLaunch.Launcher.LaunchReport(Convert.ToInt64(this.ID));

            oRep = null;

            return returnValue;
        }
        public int LogRequest(Int64 OutputFormat, params object[] ParameterValues)
        {
            string strParam = "";
            // Only the first parameter value is sent, as its ToString text; later values are
            // ignored, and a null first value throws NullReferenceException.
            if (ParameterValues != null && ParameterValues.Length > 0)
            {
               strParam = ParameterValues[0].ToString();
            }
            
            int oresult = 0;
            Application oApp = (Application)Application;
            Repository oRep = (Repository)Repository;

            try
            {
                string strError = "";
                string strUser = oRep.User;
                string strUserPass = "PSWD";

                int tid = 0;
                // Tenant codes are compared after ToUpper, so matching ignores case. If several
                // tenants match, the last one wins; if none match, tid stays 0.
                if (oRep.Tenants.Count > 0)
                {
                    foreach (ITenant t in oRep.Tenants)
                    {
                        if (t.Code.ToUpper() == oRep.TenantCode.ToUpper())
                        {
                            tid = int.Parse(((IEvdaviaObject)t).ID);
                        }
                    }
                }

                // The report ID is narrowed to int for RunReport, and the connection string is
                // obtained by passing this report to Connectivity.SVDConnectionString.
                oresult = RunReport(Connectivity.SVDConnectionString(this), (int)Convert.ToInt64(this.ID), strUser, strUserPass, (int)OutputFormat, strParam, "", tid);
                if (!string.IsNullOrEmpty(strError))
                {
                    throw new Exception(strError);
                }
            }
            catch (Exception objException)
            {
                throw objException;
            }
            finally
            {
                oRep = null;
            }
            return oresult;
        }


        private int RunReport(String ConnectionString, int iReportID, String strUserName, String strPassword, int iFileFormat, String strParams, String strExternalDataFile, int tenantID)
        {
            

            object[,] arrParams = new object[3, 1];

            string strParamCmd = null;
            string strRptName = null;

            strParamCmd = strParams;


            // The name is the report name plus a 22-character suffix, such as
            // _yyyyMMdd_02_05_09_123 for 14:05:09.123. Because hh is the 12-hour clock, 02:05 and
            // 14:05 produce the same text. GetInsertRequestCommand cuts names to 50 characters, so
            // a report name longer than 28 characters loses the end of this suffix.
            strRptName = Name + "_" + DateTime.Now.ToString("yyyyMMdd_hh_mm_ss_fff");
            // TimeLogged and StartTime both hold the current time, formatted with the current
            // culture's default pattern and read in two separate calls.
            return InsertRequest(ConnectionString, iReportID, strRptName, DateTime.Now.ToString(), DateTime.Now.ToString(), strUserName, strPassword, iFileFormat, strParamCmd, strExternalDataFile, tenantID);

        }

        private int InsertRequest(string ConnectionString, int iReportID, String strReportName, String strTimeLogged, String strStartTime, String strUser, String strPassword, int iFileFormat, String strParamCmd, String strExternalDataFile, int tenantID)
        {
            CData objData;
            int iRequestID = 0;
            try
            {
                objData = new CData(ConnectionString);
                string strInsert = GetInsertRequestCommand(iReportID, strReportName, strTimeLogged, strStartTime, strUser, strPassword, iFileFormat, strParamCmd, strExternalDataFile, tenantID);
                // ExecuteScalar is used here only to run the INSERT; its result is not read.
                objData.ExecuteScalar(strInsert);
                // The returned request ID is whatever MAX(ID) is when this second query runs on
                // the same CData object, right after the insert.
                String strMax = GetMaxRequestIdCommand();
                using (System.Data.IDataReader oReader = objData.GetDataReader(strMax))
                {
                    iRequestID = GetFirstValue(oReader);
                }
                objData.DisConnect();
            }
            catch (Exception objException)
            {
                throw objException;
            }
            finally
            {
                objData = null;
            }
            return iRequestID;
        }

        private int GetFirstValue(System.Data.IDataReader iReader)
        {
            int iReturnValue = 0;
            // Reads every row and keeps the last first-column value. For the single-row MAX query
            // that is the one value; with no rows the result is 0.
            while (iReader.Read())
            {
                iReturnValue = iReader.GetInt32(0);
            }
            return iReturnValue;
        }

        private string GetInsertRequestCommand(int iReportID, String strReportName, String strTimeLogged, String strStartTime, String strUser, String strPassword, int iFileFormat, String strParamCmd, String strExternalDataFile, int tenantID)
        {
            // The name is cut before SqlText doubles its quotes, so the escaped name can be longer
            // than 50 characters: 50 characters containing one apostrophe become 51.
            if (strReportName.Length > 50)
            {
                strReportName = strReportName.Substring(0, 50);
            }
            // Integers are inlined without quotes and every string goes through SqlText. The
            // column list and the values are in the same order, with ParameterString before
            // FileFormat.
            return "Insert into request (name, ReportID, TimeLogged, StartTime, UserName, UserPassword, ParameterString, FileFormat, ExternalDataFile, tenant_id) Values('" + SqlText(strReportName) + "'," + iReportID + ",'" + SqlText(strTimeLogged) + "','" + SqlText(strStartTime) + "','" + SqlText(strUser) + "','" + SqlText(strPassword) + "','" + SqlText(strParamCmd) + "'," + iFileFormat + ",'" + SqlText(strExternalDataFile) + "', " + tenantID.ToString() + ")";
        }
        private static string SqlText(string value)
        {
            // Null becomes an empty string, so a missing value is stored as '' and not as NULL;
            // O'Brien becomes O''Brien.
            if (value == null)
            {
                return "";
            }
            return value.Replace("'", "''");
        }
        private string GetMaxRequestIdCommand()
        {
            return "Select MAX(ID) from Request";
        }

        String GetCorePath()
        {
            if (Parent != null)
            {
                // A folder sits under a repository, which sits under the application, so this
                // takes three Parent steps and a repository parent takes two. Any other ancestor
                // type throws InvalidCastException.
                if (Parent is Folder)
                {
                    return ((Application)this.Parent.Parent.Parent).CorePath;
                }
                if (Parent is Repository)
                {
                    return ((Application)this.Parent.Parent).CorePath;
                }
                else
                {
                    return "";
                }
            }
            else
            {
                return "";
            }
        }
        #endregion
        #region "Delete Methods"
        public void Delete(bool deleteContainer, bool deleteSubReports)
        {
            ReportDeletions oReportDeletions;
            int iReportID = Convert.ToInt32(this.ID);
            string strName = Name;
            oReportDeletions = new ReportDeletions(Connectivity.ConnectionString(RepositoryLocation.GetLocation(this)));
            oReportDeletions.DeleteReport(Convert.ToInt32(this.ID), deleteContainer, deleteSubReports);
            // Set only after DeleteReport returns without throwing.
            _reportDeleted = true;
            if (ReportDeleted != null)
            {
                ReportDeleted.Invoke(iReportID, strName);
            }
        }

        public void Delete(bool deleteContainer)
        {
            // The shorter overloads pass false for every flag they leave out.
            Delete(deleteContainer, false);
        }

        public void Delete()
        {
            Delete(false, false);
        }
        #endregion
	}
}

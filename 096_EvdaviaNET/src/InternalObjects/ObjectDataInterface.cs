/*
 * Reads tenants, reports, connections and security settings from the repository database and turns
 * rows into the object model's collections. Each method opens its own CData on the connection
 * string from Connectivity, resolving the repository location through RepositoryLocation first.
 * Reports are read by position from an ArrayList of row arrays and filtered in memory. Tenants and
 * connections are read by column name from DataTables. Login checks stream one tenant's accessors
 * through a data reader. Text placed into hand-built SQL has its single quotes doubled.
 */
using System;
using System.Collections;
using System.Data;
using Evdavia.NET.Interfaces;
using FENVELIN;
using GARMEFEN;
using Evdavia.NET.InternalConnectivity;
using Evdavia.NET.Metabase;

using Evdavia.NET.Types;

namespace Evdavia.NET.InternalObjects
{
    internal static class ObjectDataInterface
    {
        #region Tenants

        internal static long GetTenantID(IEvdaviaObject caller)
        {
            // Doubling quotes keeps the value inside the SQL literal; for example, O'Neil becomes
            // 'O''Neil'. A tenant code with no matching row yields 0.
            return Connectivity.GetLongScalarValue("SELECT id FROM tenant WHERE code = '" + GlobalSessionState.TenantCode.Replace("'", "''") + "';", caller);
        }
        
        internal static long GetConenctionID(string connectionName, IEvdaviaObject caller)
        {
            // Same lookup against connection_info by name; it gives 0 when no connection has that
            // name.
            return Connectivity.GetLongScalarValue("SELECT id FROM connection_info WHERE name = '" + connectionName.Replace("'", "''") + "';", caller);
        }

        #endregion

        #region Reports
        /// <summary>
        /// Values of the report type column (index 33 in GetReportObjects), used there to tell cube
        /// and ETL reports from the rest.
        /// </summary>
        enum enumReportTypes
        {
            eNormalReport = 0,
            eConsolidationReport = -1,
            eSubQueryReport = 2,
            eUnionReport = 3,
            eCubeReport = 4,
            eCubeDef = 5,
            eExcelLinkReport = 6,
            eETLDataPump = 7,
            eETLScript = 8,
            eETLDBCloner = 9,
            eETLPackage = 10
        }

        internal static ArrayList GetReports(IEvdaviaObject caller, string CorePath)
        {
            string location = RepositoryLocation.GetLocation(caller);
            

            // Stays 0 when the session has no tenant code, so no tenant lookup is run.
            long tenant_id = 0;

            if (GlobalSessionState.TenantCode.Length > 0)
            {
                tenant_id = GetTenantID(caller);
            }

            CData eData = new CData(Evdavia.NET.InternalConnectivity.Connectivity.ConnectionString(location));
            long folderID = 0;

            // Only a Folder caller supplies a folder ID; every other caller passes 0.
            folderID = (caller is Folder) ? Convert.ToInt64(caller.ID) : 0;
            
            return eData.GetDataArrayList(Evdavia.NET.Metabase.SQL.DetailedReportList(folderID, tenant_id));
        }
        /// <summary>
        /// Filters the rows from GetReports in memory. CubeReports and ETLReports each work as a
        /// switch: true keeps only reports of that kind and false removes them. An empty SystemCode
        /// or Type matches every report.
        /// </summary>
        internal static ReportCollection GetReportObjects(Evdavia.NET.Interfaces.EvdaviaObject Parent, bool PublishedOnly, bool CubeReports,
            bool ETLReports, bool ReportsAvailableViaSDKOnly, string Type, string SystemCode)
        {   
           
            
            ReportCollection Reports = new ReportCollection();
            Report report = null;            

            ArrayList r = GetReports(Parent, GlobalSessionState.CorePath);

            bool IsCubeReport = false;
            bool IsETLReport = false;
            bool AvailableViaSDK = false;

            string reportType = "";
            string reportSystemCode = "";
            int revision = 0;

            int type = 0;

            bool reportLocked = false;
            bool reportUnlockOnCopy = false;
            string reportUnlockPassword = "";

            foreach (object[] ReportData in r)
            {
                // Integer columns are unboxed with (int), so they must hold Int32 values, and
                // DBNull becomes 0. A 0 in column 3 marks the report as published.
                type = (int)(ReportData[3] is System.DBNull ? 0 : ReportData[3]);
                bool IsReportPublished = (type == 0);

                type = (int)(ReportData[39] is System.DBNull ? 0 : ReportData[39]);
                AvailableViaSDK = (type != 0);
                
                type = (int)(ReportData[33] is System.DBNull ? 0 : ReportData[33]);
                IsCubeReport = ((type == (Int32)enumReportTypes.eCubeReport) || (type == (Int32)enumReportTypes.eCubeDef));
                // Data pump, script, DB cloner and package types all count as ETL.
                IsETLReport = ((type == (Int32)enumReportTypes.eETLDataPump) || (type == (Int32)enumReportTypes.eETLDBCloner) || (type == (Int32)enumReportTypes.eETLPackage) || (type == (Int32)enumReportTypes.eETLScript));

                reportSystemCode = (string)(ReportData[37] is System.DBNull ? "" : ReportData[37]);
                reportType = (string)(ReportData[57] is System.DBNull ? "" : ReportData[57]);
                // DBNull or an empty string gives revision 0; otherwise the value is converted, so
                // "3" becomes 3.
                revision = Convert.ToInt32(ReportData[56] is System.DBNull ? 0 : ReportData[56].ToString()=="" ? 0:ReportData[56]);

                type = (int)(ReportData[12] is System.DBNull ? 0 : ReportData[12]);
                reportLocked = (type != 0);

                type = (int)(ReportData[29] is System.DBNull ? 0 : ReportData[29]);
                reportUnlockOnCopy = (type != 0);

                reportUnlockPassword = (string)(ReportData[17] is System.DBNull ? "" : ReportData[17]);

                // Worked case: with PublishedOnly true and column 3 holding 1, the first test
                // fails, so the report is skipped whatever the other flags say.
                if ((IsReportPublished || PublishedOnly==false)
                    &&
                    (AvailableViaSDK || ReportsAvailableViaSDKOnly==false)
                    &&
                    ((CubeReports == true && IsCubeReport != false) || (CubeReports == false && IsCubeReport == false))
                    &&
                    ((ETLReports == true && IsETLReport != false) || (ETLReports == false && IsETLReport == false))
                    &&
                    (SystemCode == reportSystemCode || SystemCode == "")
                    &&
                    (Type == reportType || Type == "")
                    )
                {
                    report = new Report();
                    report.ID = Convert.ToString(ReportData[0]);
                    // Name and Description are cast without a DBNull check, so a DBNull in column
                    // 1 or 2 throws InvalidCastException.
                    report.Name = (string)ReportData[1];
                    report.Description = (string)ReportData[2];
                    report.Parent = Parent;
                    report.MuduleCode = (string)(ReportData[36] is System.DBNull ? "" : ReportData[36]);
                    report.SystemCode = reportSystemCode;
                    report.Code = (string)(ReportData[38] is System.DBNull ? "" : ReportData[38]);
                    report.Revision = revision;
                    report.Type = reportType;
                    // Any nonzero value in column 49 gives true.
                    report.ShowOnlyWhenNoRowMasking = Convert.ToBoolean((ReportData[49] is System.DBNull ? 0 : ReportData[49]));
                    report.Locked = reportLocked;
                    report.UnlockReportOnCopy = reportUnlockOnCopy;
                    report.UnlockPassword = reportUnlockPassword;
                    Reports.Add(report);
                }
            }

            return Reports;
        }
        
        #endregion

        #region Tenants

        internal static TenantCollection GetTenants(IEvdaviaObject caller)
        {
            TenantCollection tenants = new TenantCollection();
            Tenant tenant = null;
            CData eData = new CData(Evdavia.NET.InternalConnectivity.Connectivity.ConnectionString(RepositoryLocation.GetLocation(caller)));

            foreach (DataRow tRow in eData.GetDataTable(Evdavia.NET.Metabase.SQL.GetTenants()).Rows)
            {
                tenant = new Tenant(true);

                tenant.ID = tRow["id"].ToString();
                tenant.Name = tRow["name"].ToString();
                tenant.Code = tRow["code"].ToString();

                tenant.DBConnection = null;
                // A second query runs for each tenant to get its database connection details. Only
                // the first row is used, and DBConnection stays null when there is none. The
                // tenant id must parse as an Int32.
                DataTable iTable = eData.GetDataTable(Evdavia.NET.Metabase.SQL.GetTenantDBConnectionDetails(int.Parse(tenant.ID)));

                if (iTable.Rows.Count > 0)
                {
                    TenantDBConnection connection = new TenantDBConnection();

                    DataRow iRow = iTable.Rows[0];

                    // conn_type_id is unboxed straight to eConnectionTypes, so it must be stored
                    // as the enum's underlying integer type.
                    connection.DBConnType = (eConnectionTypes)iRow["conn_type_id"];
                    connection.DBServer = (iRow["db_server"] is System.DBNull ? "" : iRow["db_server"].ToString());
                    connection.DBCatalog = (iRow["db_catalog"] is System.DBNull ? "" : iRow["db_catalog"].ToString());
                    connection.DBUser = (iRow["db_uid"] is System.DBNull ? "" : iRow["db_uid"].ToString());
                    // The stored password is copied as it is into DBPasswordEncrypted.
                    connection.DBPasswordEncrypted = (iRow["db_pswd"] is System.DBNull ? "" : iRow["db_pswd"].ToString());

                    tenant.DBConnection = connection;
                }

                tenants.Add(tenant);
            }
            return tenants;
        }

        #endregion
        #region Connections

        internal static ConnectionCollection GetConnections(IEvdaviaObject caller, int ID, string Name)
        {
            ConnectionCollection connections = new ConnectionCollection();
            Connection connection = null;
            CData eData = new CData(Evdavia.NET.InternalConnectivity.Connectivity.ConnectionString(RepositoryLocation.GetLocation(caller)));

            DataTable iTable;

            // Selection order: a positive ID wins; otherwise a non-null Name is used, even an
            // empty one; otherwise every connection is read.
            if (ID > 0)
            {
                iTable = eData.GetDataTable(Evdavia.NET.Metabase.SQL.GetConnections(ID));
            }
            else if (Name != null)
            {
                iTable = eData.GetDataTable(Evdavia.NET.Metabase.SQL.GetConnections(Name));
            }
            else
            {
                iTable = eData.GetDataTable(Evdavia.NET.Metabase.SQL.GetConnections());
            }

            foreach (DataRow cRow in iTable.Rows)
            {
                connection = new Connection();

                connection.ID = cRow["id"].ToString();
                connection.Name = cRow["name"].ToString();
                connection.Server = (cRow["server"] is System.DBNull ? "" : cRow["server"].ToString());
                connection.Catalog = (cRow["catalog"] is System.DBNull ? "" : cRow["catalog"].ToString());
                connection.User = (cRow["uid"] is System.DBNull ? "" : cRow["uid"].ToString());
                connection.Password = (cRow["pwd"] is System.DBNull ? "" : cRow["pwd"].ToString());
                // DBNull in either flag column counts as false. Any other value goes through
                // Convert.ToBoolean, so nonzero numbers mean true.
                connection.IsAutoConnection = ((cRow["is_pvs_auto_connect"] is System.DBNull) ? false : Convert.ToBoolean(cRow["is_pvs_auto_connect"]));
                connection.IsConsolidationConnection = ((cRow["extra_1_int"] is System.DBNull) ? false : Convert.ToBoolean(cRow["extra_1_int"]));

                connections.Add(connection);
            }
            
            return connections;
        }

        #endregion

        #region Security

        internal static bool GetIsSecurityOn(IEvdaviaObject caller)
        {
            object scalar = null;
            // Only the first row of master is read.
            scalar = new CData(Evdavia.NET.InternalConnectivity.Connectivity.ConnectionString(RepositoryLocation.GetLocation(caller))).ExecuteScalar("SELECT TOP 1 security_on FROM master");

                
            // When there is no row the result is null, which counts as security off.
            if (scalar != null)
            {
                return Convert.ToBoolean(scalar);
            }
            else
            {
                return false;
            }

        }

        /// <summary>
        /// Are the credentials valid for a login
        /// </summary>
        /// <param name="caller">calling object</param>
        /// <param name="TenantCode">the tenant code</param>
        /// <param name="Username">the username</param>
        /// <param name="Password">the password</param>
        /// <param name="ReturnMessage">informative message (validity of authentication</param>
        /// <returns>are the credentials valid for a login</returns>
        internal static bool IsUserAuthenticated(IEvdaviaObject caller, string TenantCode, string Username, string Password, ref string ReturnMessage)
        {

            bool isAuthenticaed = false;
           
            // A null TenantCode is treated as empty. All accessors of the tenant are read, ordered
            // by name, and matched in memory.
            string sql = "SELECT accesor.id, accesor.name, accesor.pswd, accesor.type_id FROM (accesor INNER JOIN tenant_accesors ON accesor.id = tenant_accesors.accesor_id) INNER JOIN tenant ON tenant_accesors.tenant_id = tenant.id WHERE (((tenant.code)='" + (TenantCode ?? "").Replace("'", "''") + "')) ORDER BY accesor.name";

            CData data = new CData(Evdavia.NET.InternalConnectivity.Connectivity.ConnectionString(RepositoryLocation.GetLocation(caller)));
            IDataReader reader = data.GetDataReader(sql);

            bool foundAccessor = false;
            while (reader.Read())
            {
                object oID = reader.GetValue(0);
                object AccessorName = reader.GetValue(1);
                object AccessorPassword = reader.GetValue(2);

                // Name and password are compared with ordinal, case-sensitive string equality. A
                // DBNull name or password makes these casts throw.
                if ((string)AccessorName == Username)
                {
                    foundAccessor = true;

                    if ((string)AccessorPassword == Password)
                    {
                        isAuthenticaed = true;
                        // The first accessor with both a matching name and a matching password
                        // ends the scan.
                        break;
                    }
                    else
                    {
                       // On success this message is not reset. With two accessors named ann
                       // holding passwords x and y, and Password y, the method returns true while
                       // ReturnMessage still reads Password Incorrect.
                       ReturnMessage="Password Incorrect";
                    }
                }
            }
            reader.Close();
            data.DisConnect();

            if (foundAccessor == false)
            {
                // Set only when no accessor of that name exists in the tenant, and it overwrites
                // any message the caller passed in.
                ReturnMessage = "Username Does Not Exist";
            }

            return isAuthenticaed;
        }
        #endregion
    }
}

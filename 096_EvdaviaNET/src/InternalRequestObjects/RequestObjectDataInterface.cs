/*
 * Reads and maintains report requests in the repository: it lists them as Request objects,
 * archives, purges and trims the request and archive tables, and changes request status. Each
 * method opens its own CData on the connection string from Connectivity and takes its SQL from the
 * Evdavia.NET.Metabase.SQL builders. Results of ExecuteScalar are ignored except for row counts.
 * Where rows move, the copy into the archive is issued before the delete from the request table.
 */
using System.Collections;
using System.Data;
using Evdavia.NET.Interfaces;
using Evdavia.NET.Types;
using FENVELIN;
using System;

using GARMEFEN;

using Evdavia.NET.InternalConnectivity;

namespace Evdavia.NET.InternalRequestObjects
{
    internal static class RequestObjectDataInterface
    {
        internal static ArrayList GetRequests(IEvdaviaObject caller, eRequestStatus status, string user, string processServer)
        {
            CData eData = new CData(Evdavia.NET.InternalConnectivity.Connectivity.ConnectionString(RepositoryLocation.GetLocation(caller)));
            // Filters by status, user and process server; the other arguments are passed as fixed
            // values.
            return eData.GetDataArrayList(Evdavia.NET.Metabase.SQL.ReportRequest(-1, null, "id", (int)status, user, processServer));
        }
        internal static RequestCollection GetRequestObjects(EvdaviaObject Parent, eRequestStatus status, string user, string processServer)
        {
            RequestCollection Requests = new RequestCollection();
            Request request = null;

            // Rows are read by position, 0 to 26. DBNull gives an empty string for text, 0 for
            // numbers, new DateTime(1900, 1, 1) for dates and eWait for status. Text columns are
            // cast with (string), so they must be strings when not DBNull.
            foreach (object[] RequestData in GetRequests(Parent, status, user, processServer))
            {
                request = new Request();
                request.ID = Convert.ToString(RequestData[0]);
                request.Name = (RequestData[1] is System.DBNull ? "" : (string)RequestData[1]);
                request.ReportId = RequestData[2] is System.DBNull ? 0 : Convert.ToInt64(RequestData[2]);
                request.TimeLogged = (RequestData[3] is System.DBNull ? new DateTime(1900, 1, 1) : (DateTime)RequestData[3]);
                request.StartTime = (RequestData[4] is System.DBNull ? new DateTime(1900, 1, 1) : (DateTime)RequestData[4]);
                request.UserName = (RequestData[5] is System.DBNull ? "" : (string)RequestData[5]);
                request.UserPassword = (RequestData[6] is System.DBNull ? "" : (string)RequestData[6]);
                request.ParameterString = (RequestData[7] is System.DBNull ? "" : (string)RequestData[7]);
                // Status is unboxed straight to eRequestStatus, so the column must hold the enum's
                // underlying integer type.
                request.Status = (RequestData[8] is System.DBNull ? eRequestStatus.eWait : (eRequestStatus)RequestData[8]);
                request.CompletionTime = (RequestData[9] is System.DBNull ? new DateTime(1900, 1, 1) : (DateTime)RequestData[9]);
                request.ExecutionStatus = (RequestData[10] is System.DBNull ? "" : (string)RequestData[10]);
                request.Errordetails = (RequestData[11] is System.DBNull ? "" : (string)RequestData[11]);
                request.ErrNumber = (RequestData[12] is System.DBNull ? 0 : Convert.ToInt64(RequestData[12]));
                request.InstanceID = (RequestData[13] is System.DBNull ? 0 : Convert.ToInt64(RequestData[13]));
                request.OutputFile = (RequestData[14] is System.DBNull ? "" : (string)RequestData[14]);
                request.ProcessServer = (RequestData[15] is System.DBNull ? "" : (string)RequestData[15]);
                request.ProcessID = (RequestData[16] is System.DBNull ? 0 : Convert.ToInt64(RequestData[16]));
                request.ExcelProcessID = (RequestData[17] is System.DBNull ? 0 : Convert.ToInt64(RequestData[17]));
                request.RequestTerminate = (RequestData[18] is System.DBNull ? 0 : Convert.ToInt64(RequestData[18]));
                request.FileFormat = (RequestData[19] is System.DBNull ? 0 : Convert.ToInt64(RequestData[19]));
                request.SysApp = (RequestData[20] is System.DBNull ? "" : (string)RequestData[20]);
                request.SysUser = (RequestData[21] is System.DBNull ? "" : (string)RequestData[21]);
                request.SysMachine = (RequestData[22] is System.DBNull ? "" : (string)RequestData[22]);
                request.DeliveryMethod = (RequestData[23] is System.DBNull ? 0 : Convert.ToInt64(RequestData[23]));
                request.ScheduledFor = (RequestData[24] is System.DBNull ? new DateTime(1900, 1, 1) : (DateTime)RequestData[24]);
                request.ExternalDataFile = (RequestData[25] is System.DBNull ? "" : (string)RequestData[25]);
                request.TenantID = (RequestData[26] is System.DBNull ? 0 : Convert.ToInt64(RequestData[26]));
                // Execution time is not read from the row; it is set to 0 here.
                request.ExecutionSeconds = 0;
                request.Parent = Parent;
                Requests.Add(request);
            }

            return Requests;
        }

        internal static void ArchiveRequestsOlderThan(IEvdaviaObject caller, string CorePath, int numberOfDays)
        {
            // With numberOfDays 30 the cutoff is 30 days before now, and a negative value puts the
            // cutoff in the future. DateTime.Now is read separately for each statement, so the two
            // cutoffs can differ by the time between the calls. The archive copy runs first;
            // swapping the steps would delete rows before they are copied.
            CData eData = new CData(Evdavia.NET.InternalConnectivity.Connectivity.ConnectionString(RepositoryLocation.GetLocation(caller)));

            //move requests greater than numberOfDays from the requests table to the archive table
            eData.ExecuteScalar(Evdavia.NET.Metabase.SQL.MoveRequestsOlderThanToArchive(DateTime.Now.AddDays(numberOfDays * -1)));

            //delete all requests that occur before then from tje request table
            eData.ExecuteScalar(Evdavia.NET.Metabase.SQL.DeleteRequestsOlderThan(DateTime.Now.AddDays(numberOfDays * -1)));
        }

        internal static void PurgeRequestsArchiveOlderThan(IEvdaviaObject caller, string CorePath, int numberOfDays)
        {
            // Same cutoff rule as ArchiveRequestsOlderThan, applied to the archive table only.
            CData eData = new CData(Evdavia.NET.InternalConnectivity.Connectivity.ConnectionString(RepositoryLocation.GetLocation(caller)));

            //delete all requests that occur before numberOfDays in the archive table
            eData.ExecuteScalar(Evdavia.NET.Metabase.SQL.DeleteArchivedRequestsOlderThan(DateTime.Now.AddDays(numberOfDays * -1)));
        }

        internal static void ApplyRequestTableLimit(IEvdaviaObject caller, string CorePath, int limit)
        {
            // The row count is unboxed with (int), so the count query must return an Int32.
            CData eData = new CData(Evdavia.NET.InternalConnectivity.Connectivity.ConnectionString(RepositoryLocation.GetLocation(caller)));

            // Get the number of rows in our requests table
            int numRows = (int)eData.ExecuteScalar(Evdavia.NET.Metabase.SQL.RequestTableRowCount());

            // Example: 1200 rows with limit 1000 asks for 200 rows to be moved. At or under the
            // limit, both tables are left untouched.
            if (numRows > limit)
            {
                // Copy over and remove the oldest ones
                // Do not remove requests that are in progress
                int[] statuses = new int[5] {
                    (int)eRequestStatus.eSuccess,
                    (int)eRequestStatus.eFail,
                    (int)eRequestStatus.eInvalid,
                    (int)eRequestStatus.eTerminated,
                    (int)eRequestStatus.eError
                };

                eData.ExecuteScalar(Evdavia.NET.Metabase.SQL.MoveTOPNRequestsToArchive(numRows - limit, statuses));

                // Removes from the request table each row whose id is now in the archive table, so
                // it depends on the move above having run first.
                eData.ExecuteScalar(Evdavia.NET.Metabase.SQL.DeleteRequestTableWhereIDInArchiveTable());
            }
        }

        internal static void ApplyRequestArchiveTableLimit(IEvdaviaObject caller, string CorePath, int limit)
        {
            CData eData = new CData(Evdavia.NET.InternalConnectivity.Connectivity.ConnectionString(RepositoryLocation.GetLocation(caller)));

            // Same Int32 unboxing rule applies to the archive count.
            int numRows = (int)eData.ExecuteScalar(Evdavia.NET.Metabase.SQL.RequestArchiveTableRowCount());

            // Example: 5000 archived rows with limit 4000 deletes 1000; at or under the limit
            // nothing is deleted.
            if (numRows > limit)
            {
                eData.ExecuteScalar(Evdavia.NET.Metabase.SQL.DeleteTOPNArchivedRequests(numRows - limit));
            }
        }

        internal static void KillHangingShelledRequests(IEvdaviaObject caller, string CorePath)
        {
            // The output-generation status and the error status are passed to the builder, in that
            // order.
            CData eData = new CData(Evdavia.NET.InternalConnectivity.Connectivity.ConnectionString(RepositoryLocation.GetLocation(caller)));

            // Change the status of all "Busy" requests that didn't execute for some reason (usually a hang or power outage...) to error
            eData.ExecuteScalar(Evdavia.NET.Metabase.SQL.KillHangingShelledRequests((int)eRequestStatus.eOutputGenInProgress, (int)eRequestStatus.eError));
        }

        internal static RequestCollection GetHangingRequestsOrTerminationRequestedRequestObjects(IEvdaviaObject caller, DateTime hangDateCompare)
        {            
            // Rows are read by column name here. The eExecute status and the hang comparison time
            // are passed to the query.
            DataTable Rows = new CData(Evdavia.NET.InternalConnectivity.Connectivity.ConnectionString(RepositoryLocation.GetLocation(caller))).GetDataTable(Evdavia.NET.Metabase.SQL.HangingOrTerminationRequestedRequests(Convert.ToInt32(eRequestStatus.eExecute), hangDateCompare));           
            RequestCollection Requests = new RequestCollection();

            foreach (DataRow iRow in Rows.Rows)
            {
                Request request = new Request();

                request.ID = Convert.ToString(iRow["id"]);
                request.Name = (iRow["name"] is System.DBNull ? "" : (string)iRow["name"]);
                request.ReportId = (iRow["reportid"] is System.DBNull ? 0 : Convert.ToInt64(iRow["reportid"]));
                request.TimeLogged = (iRow["TimeLogged"] is System.DBNull ? new DateTime(1900, 1, 1) : (DateTime)iRow["TimeLogged"]);
                request.StartTime = (iRow["StartTime"] is System.DBNull ? new DateTime(1900, 1, 1) : (DateTime)iRow["StartTime"]);
                request.UserName = (iRow["UserName"] is System.DBNull ? "" : (string)iRow["UserName"]);
                request.UserPassword = (iRow["UserPassword"] is System.DBNull ? "" : (string)iRow["UserPassword"]);
                request.ParameterString = (iRow["ParameterString"] is System.DBNull ? "" : (string)iRow["ParameterString"]);
                request.Status = (iRow["Status"] is System.DBNull ? eRequestStatus.eWait : (eRequestStatus)iRow["Status"]);
                request.CompletionTime = (iRow["CompletionTime"] is System.DBNull ? new DateTime(1900, 1, 1) : (DateTime)iRow["CompletionTime"]);
                request.ExecutionStatus = (iRow["ExecutionStatus"] is System.DBNull ? "" : (string)iRow["ExecutionStatus"]);
                request.Errordetails = (iRow["ErrDescription"] is System.DBNull ? "" : (string)iRow["ErrDescription"]);
                request.ErrNumber = (iRow["ErrNumber"] is System.DBNull ? 0 : Convert.ToInt64(iRow["ErrNumber"]));
                request.InstanceID = (iRow["InstanceID"] is System.DBNull ? 0 : Convert.ToInt64(iRow["InstanceID"]));
                request.OutputFile = (iRow["OutputFile"] is System.DBNull ? "" : (string)iRow["OutputFile"]);
                request.ProcessServer = (iRow["ProcessServer"] is System.DBNull ? "" : (string)iRow["ProcessServer"]);
                request.ProcessID = (iRow["ProcessID"] is System.DBNull ? 0 : Convert.ToInt64(iRow["ProcessID"]));
                request.ExcelProcessID = (iRow["ExcelProcessID"] is System.DBNull ? 0 : Convert.ToInt64(iRow["ExcelProcessID"]));
                request.RequestTerminate = (iRow["RequestTerminate"] is System.DBNull ? 0 : Convert.ToInt64(iRow["RequestTerminate"]));
                request.FileFormat = (iRow["FileFormat"] is System.DBNull ? 0 : Convert.ToInt64(iRow["FileFormat"]));
                request.SysApp = (iRow["SysApp"] is System.DBNull ? "" : (string)iRow["SysApp"]);
                request.SysUser = (iRow["SysUser"] is System.DBNull ? "" : (string)iRow["SysUser"]);
                request.SysMachine = (iRow["SysMachine"] is System.DBNull ? "" : (string)iRow["SysMachine"]);
                request.DeliveryMethod = (iRow["DeliveryMethod"] is System.DBNull ? 0 : Convert.ToInt64(iRow["DeliveryMethod"]));
                request.ScheduledFor = (iRow["ScheduledFor"] is System.DBNull ? new DateTime(1900, 1, 1) : (DateTime)iRow["ScheduledFor"]);
                request.ExternalDataFile = (iRow["ExternalDataFile"] is System.DBNull ? "" : (string)iRow["ExternalDataFile"]);
                // tenant_id is unboxed with (long) rather than converted, so the column must hold
                // an Int64.
                request.TenantID = (iRow["tenant_id"] is System.DBNull ? 0 : (long)iRow["tenant_id"]);
                request.ExecutionSeconds = 0;                
                // Each request gets the caller's Parent, not the caller itself as in
                // GetRequestObjects.
                request.Parent = caller.Parent;                
                Requests.Add(request);
            }

            return Requests;
        }
        internal static void ChangeRequestStatus(IEvdaviaObject caller, int requestID, eRequestStatus newStatus)
        {
            CData eData = new CData(Evdavia.NET.InternalConnectivity.Connectivity.ConnectionString(RepositoryLocation.GetLocation(caller)));
            eData.ExecuteScalar(Evdavia.NET.Metabase.SQL.ChangeRequestStatus(requestID, (int)newStatus));
        }

        internal static void TerminateRequest(IEvdaviaObject caller, int requestID, string errorDescription)
        {
            CData eData = new CData(Evdavia.NET.InternalConnectivity.Connectivity.ConnectionString(RepositoryLocation.GetLocation(caller)));
            // Termination sets the error status together with the given description.
            eData.ExecuteScalar(Evdavia.NET.Metabase.SQL.TerminateRequest(requestID, (int)eRequestStatus.eError, errorDescription));
        }

        internal static int GetBusyRequestCount(IEvdaviaObject caller)
        {
            CData eData = new CData(Evdavia.NET.InternalConnectivity.Connectivity.ConnectionString(RepositoryLocation.GetLocation(caller)));
            // Busy means eExecute or eOutputGenInProgress. The count is unboxed with (int), so the
            // query must return an Int32.
            return (int)eData.ExecuteScalar(Evdavia.NET.Metabase.SQL.GetBusyRequestsCount((int)eRequestStatus.eExecute, (int)eRequestStatus.eOutputGenInProgress));            
        }        
    }
}

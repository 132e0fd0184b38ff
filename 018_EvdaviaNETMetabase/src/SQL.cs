/*
 * Builds SQL text for a report metabase and its request queue; callers execute the returned
 * strings, and nothing here runs a query. Every method is static and stateless, and most overloads
 * funnel into two builders: DetailedReportList assembles the report-and-folder join, and
 * ReportRequest assembles filtered selects on the request table. The remaining methods return
 * fixed or lightly parameterised statements for archiving, purging, status changes, tenants and
 * connection lookups. Several of these are limited to the current machine through
 * Environment.MachineName. Archiving is split into a copy statement and a delete statement, and
 * running the delete before the copy would lose the rows.
 */
using System;

namespace Evdavia.NET.Metabase
{
	/// <summary>
	/// Abstract, with only static members, so it cannot be instantiated and only holds the query
	/// builders.
	/// </summary>
	public abstract class SQL
	{
		#region DetailedReportList

		/// <summary>
		/// Builds a query listing reports together with their folder membership
		/// details from the group_detail table, optionally filtered by folder and tenant.
		/// </summary>
		/// <returns>A SQL Query</returns>
		public static string DetailedReportList(long FolderId, long TenantId)
		{
			string sqlFromClause = "";
			string sqlWhereClause = "";
			string sql = "";
			string CRLF = System.Environment.NewLine;

			bool multi = false;
			// Any positive TenantId switches on tenant filtering; zero or a negative value, such
			// as the -1 the overloads pass, lists reports of every tenant.
			multi = TenantId > 0;

			// The select list is built in sqlFromClause and copied into sql; the same variable is
			// then reused for the FROM part, so that copy must happen before the FROM text
			// overwrites it.
			sqlFromClause = "SELECT " + CRLF;
			sqlFromClause += "rp.ID, " + CRLF;
			sqlFromClause += "rp.name, " + CRLF;
			sqlFromClause += "rp.Description, " + CRLF;
			sqlFromClause += "rp.published, " + CRLF;
			sqlFromClause += "rp.output_template, " + CRLF;
			sqlFromClause += "rp.distinct_rows, " + CRLF;
			sqlFromClause += "rp.auto_format_sheet_1, " + CRLF;
			sqlFromClause += "rp.params_to_sheet_2, " + CRLF;
			sqlFromClause += "rp.hide_sheet_1, " + CRLF;
			sqlFromClause += "rp.protect_book, " + CRLF;
			sqlFromClause += "rp.retain_run_instances, " + CRLF;
			sqlFromClause += "rp.instance_audit, " + CRLF;
			sqlFromClause += "rp.locked, " + CRLF;
			sqlFromClause += "rp.add_dt_stamp, " + CRLF;
			sqlFromClause += "rp.mod_dt_stamp " + CRLF;

			sqlFromClause += ", " + CRLF + "rp.cube_file ";
			sqlFromClause += ", " + CRLF + "rp.last_refresh_dt_stamp ";
			sqlFromClause += ", " + CRLF + "rp.locked_pswd ";
			sqlFromClause += ", " + CRLF + "rp.top_rows ";
			sqlFromClause += ", " + CRLF + "rp.pump_targ_conn_name ";
			sqlFromClause += ", " + CRLF + "rp.pump_targ_sql ";
			sqlFromClause += ", " + CRLF + "rp.pump_targ_truncate_first ";
			sqlFromClause += ", " + CRLF + "rp.pump_targ_object_check_exist ";
			sqlFromClause += ", " + CRLF + "rp.pump_targ_ddl_create ";
			sqlFromClause += ", " + CRLF + "rp.pump_post_scripts ";
			sqlFromClause += ", " + CRLF + "rp.pump_target_action ";
			sqlFromClause += ", " + CRLF + "rp.pump_key_fields ";
			sqlFromClause += ", " + CRLF + "rp.functional_guid ";
			sqlFromClause += ", " + CRLF + "rp.render_method ";
			sqlFromClause += ", " + CRLF + "rp.unlock_report_on_copy ";
			sqlFromClause += ", " + CRLF + "rp.post_macros ";
			sqlFromClause += ", " + CRLF + "rp.output_to ";
			sqlFromClause += ", " + CRLF + "rp.close_on_completion ";
			sqlFromClause += ", " + CRLF + "rp.consolidator ";
			sqlFromClause += ", " + CRLF + "rp.run_addins ";
			sqlFromClause += ", " + CRLF + "rp.BOOK_PSWD ";
			sqlFromClause += ", " + CRLF + "rp.sys_module ";
			sqlFromClause += ", " + CRLF + "rp.system_code ";
			sqlFromClause += ", " + CRLF + "rp.report_code ";
			sqlFromClause += ", " + CRLF + "rp.show_in_pastel ";
			sqlFromClause += ", " + CRLF + "rp.access_level ";
			sqlFromClause += ", " + CRLF + "rp.udf_int_1 ";
			sqlFromClause += ", " + CRLF + "rp.udf_int_2 ";
			sqlFromClause += ", " + CRLF + "rp.udf_int_3 "; 
			sqlFromClause += ", " + CRLF + "rp.udf_chr_1 ";
			sqlFromClause += ", " + CRLF + "rp.udf_chr_2 ";
			sqlFromClause += ", " + CRLF + "rp.udf_chr_3 "; 
			sqlFromClause += ", " + CRLF + "rp.extra_1 ";
			sqlFromClause += ", " + CRLF + "rp.extra_int_1 ";
			sqlFromClause += ", " + CRLF + "rp.extra_int_2 ";

			// The group_detail columns get a gd_ prefix so they do not clash with report columns
			// of the same name, such as id, add_dt_stamp and mod_dt_stamp.
			sqlFromClause += ", " + CRLF + "gd.id AS gd_id, ";
			sqlFromClause += CRLF + "gd.group_id AS gd_group_id, ";
			sqlFromClause += CRLF + "gd.member_id AS gd_member_id, ";
			sqlFromClause += CRLF + "gd.member_type AS gd_member_type, ";
			sqlFromClause += CRLF + "gd.add_dt_stamp AS gd_add_dt_stamp, ";
			sqlFromClause += CRLF + "gd.mod_dt_stamp AS gd_mod_dt_stamp " + CRLF;


			sqlFromClause += ", " + CRLF + "rp.extra_2 , ";
			sqlFromClause += CRLF + "rp.extra_3 , " + CRLF + "rp.extra_4 , " + CRLF + "rp.extra_5 , " + CRLF + "rp.extra_int_3 , " + CRLF + "rp.extra_int_4 , " + CRLF + "rp.extra_int_5 " + CRLF;


			// prep the sql and where clauses for the final output
			sql = sqlFromClause;
			sqlFromClause = " report rp" + CRLF;
			// Each join is wrapped in its own parentheses, which is the nesting Access SQL needs
			// when more than one join is chained.
			sqlFromClause = "(" + sqlFromClause + "INNER JOIN group_detail gd " + CRLF + "ON rp.id = gd.member_id )" + CRLF;

			if (multi)
			{
				// A LEFT JOIN keeps reports that have no row in vw_tenant_report_acc; for those
				// reports tenant_id comes back NULL, and the tenant filter below lets NULL
				// through.
				sqlFromClause = "(" + sqlFromClause + "LEFT JOIN vw_tenant_report_acc ta ON rp.id = ta.object_id)" + CRLF;
			}

			if (FolderId > 0)
			{
				// A FolderId of zero or less skips the folder filter, so a report in several
				// folders appears once for each of its group_detail rows.
				sqlWhereClause = " gd.group_id = {0}";
				sqlWhereClause = string.Format(sqlWhereClause, Convert.ToString(FolderId));
			}

			if (multi)
			{
				// Worked example: FolderId 5 and TenantId 3 give WHERE gd.group_id = 5 AND
				// ((tenant_id = 3) OR ( tenant_id IS NULL)); with FolderId -1 the clause is still
				// empty, so no AND is added.
				sqlWhereClause = sqlWhereClause + (sqlWhereClause.Length == 0 ? "" : " AND ") + "((tenant_id = " + TenantId + ") OR ( tenant_id IS NULL))";
			}

			sqlFromClause = sql + " FROM " + sqlFromClause;
			if (sqlWhereClause.Length > 0)
			{
				sqlFromClause += " WHERE " + sqlWhereClause + CRLF;
			}

			// Sorting by name and then id keeps the order fixed when two reports share a name.
			sqlFromClause += "ORDER BY rp.name, rp.id" + CRLF;
			sqlFromClause += ";" + CRLF;
			return sqlFromClause;
		}

		public static string DetailedReportList()
		{
			// Both arguments are -1, so every filter is off and all report-folder rows are listed.
			return DetailedReportList(-1, -1);
		}


		public static string SimpleReportList(long FolderID)
		{
			// Despite the name, this returns the same full column list as DetailedReportList,
			// filtered only by folder.
			return DetailedReportList(FolderID, -1);
		}


		public static string SimpleReportList()
		{
			return DetailedReportList();
		}
		#endregion

		#region Requests

		public static string ReportRequest(long Id)
		{
			// Selects every column of one request, ordered by id; a status of -1 and null user and
			// server mean those filters are skipped.
			return ReportRequest(Id, "*", "id", -1, null, null);
		}

		/// <summary>
		/// Each filter is added only when it is set: an Id other than -1, a status of zero or more,
		/// and a non-empty user or processServer. The first filter opens with WHERE and each later
		/// one adds AND. fieldList and orderBy are pasted in as given, while single quotes in user
		/// and processServer are doubled so the values stay inside their string literals.
		/// </summary>
		public static string ReportRequest(long Id, string fieldList, string orderBy, int status, string user, string processServer)
		{
			string sql;
			string sqlWhere = "";
			string CRLF = System.Environment.NewLine;
			// A null fieldList selects the full named column list; any other value, including "*"
			// or "COUNT(*)", is used as given.
			if (fieldList == null)
			{
				fieldList = "id, name, ReportID, TimeLogged, StartTime, UserName, UserPassword, ParameterString, Status, CompletionTime, ExecutionStatus, ErrDescription, ErrNumber, InstanceID, OutputFile, ProcessServer, ProcessID, ExcelProcessID, RequestTerminate, FileFormat, SysApp, SysUser, SysMachine, DeliveryMethod, ScheduledFor, ExternalDataFile, tenant_id, shell_extra, repos_code";
			}
			sql = "SELECT " + fieldList + " " + CRLF + "FROM request ";

			if (Id != -1)
			{
				sqlWhere = sqlWhere + "WHERE id = " + Id.ToString() + CRLF;
			}
			if (status >= 0)
			{
				if (sqlWhere.Length > 0)
					sqlWhere += " AND ";
				else
					sqlWhere = " WHERE ";
				// Worked example: Id 7 and status 2 produce WHERE id = 7, followed on the next
				// line by AND status = 2.
				sqlWhere = sqlWhere + " status = " + status.ToString() + CRLF;
			}
			if (user != null && user != "")
			{
				sqlWhere += sqlWhere.Length > 0 ? " AND " : "WHERE";
				sqlWhere = sqlWhere + " UserName = '" + user.ToString().Replace("'", "''") + "'" + CRLF;
			}
			if (processServer != null && processServer != "")
			{
				sqlWhere += sqlWhere.Length > 0 ? " AND " : "WHERE";
				sqlWhere = sqlWhere + " ProcessServer = '" + processServer.Replace("'", "''") + "'" + CRLF;
			}
			// A null or empty orderBy leaves the rows unordered; otherwise ORDER BY goes on its
			// own line after the filters.
			if (orderBy == null || orderBy == "")
			{
				orderBy = "";
			}
			else
			{
				orderBy = CRLF + "ORDER BY " + orderBy;
			}
			sql = sql + sqlWhere + orderBy;
			return sql;
		}

		public static string ReportRequestCount(long Id)
		{
			// Passing null for orderBy leaves out ORDER BY, so the result is a bare count; an Id
			// of -1 counts the whole table.
			return ReportRequest(Id, "COUNT(*)", null, -1, null, null);
		}

		public static string SimpleRequestList()
		{
			return ReportRequest(-1);
		}

		/// <summary>
		/// Gets all requests not yet run
		/// </summary>
		public static string PendingRequestList()
		{
			// Filters on status 0 and, because fieldList is null, returns the named column list
			// ordered by id.
			return ReportRequest(-1, null, "id", 0, null, null);
		}

		/// <summary>
		/// gets the row count of the request table
		/// </summary>
		public static string RequestTableRowCount()
		{
			return "select count(*) from request";
		}

		/// <summary>
		/// gets the record count of the request archive table
		/// </summary>
		public static string RequestArchiveTableRowCount()
		{
			return "select count(*) from request_archive";
		}

		/// <summary>
		/// deletes records that have already been copied over to the archive table
		/// </summary>
		public static string DeleteRequestTableWhereIDInArchiveTable()
		{
			return "delete from request WHERE id IN (select id from request_archive)";
		}

		/// <summary>
		/// copies the top N records with status in statuses to the ARCHIVE table
		/// </summary>
		public static string MoveTOPNRequestsToArchive(int TOPN, int[] status)
		{
			string statuslist = "";
			// Joins the values with commas, so {2, 4} gives "2, 4"; status needs at least one
			// value for the IN list to hold anything.
			foreach (int a in status)
			{
				if (statuslist != "")
					statuslist += ", ";
				statuslist += a.ToString();
			}
			// TOP together with ORDER BY id copies the N lowest ids among those statuses.
			// DeleteRequestTableWhereIDInArchiveTable then removes the copied rows from request.
			return "insert into request_archive select TOP " + TOPN.ToString() + " * from request where status IN (" + statuslist + ") ORDER BY id";
		}

		/// <summary>
		/// Deletes the top N number of records from the Request_archive table
		/// </summary>
		public static string DeleteTOPNArchivedRequests(int TOPN)
		{
			// Removes the N rows with the lowest ids from the archive.
			return "Delete from request_archive where id in (select TOP " + TOPN.ToString() + " id from request_archive order by id)";
					
		}

		/// <summary>
		/// copies all request records older than sent datetime based on request START TIME to the ARCHIVE table
		/// </summary>
		public static string MoveRequestsOlderThanToArchive(System.DateTime date)
		{
			string dateString = "";
			// The # delimiters make this a date literal in Access SQL. The month is written as an
			// abbreviated name so day and month cannot be swapped, but that name comes from the
			// invariant culture.
			dateString = "#" + date.ToString("dd/MMM/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "#";

			// The comparison is strict, so a request that started exactly at date is not copied,
			// and rows with a NULL StartTime never match.
			return "insert into request_archive select * from request WHERE (starttime < " + dateString + ")";
		}
	
		/// <summary>
		/// deletes all requests older than datetime based on request START TIME
		/// </summary>
		public static string DeleteRequestsOlderThan(System.DateTime date)
		{
			string dateString = "";
			dateString = "#" + date.ToString("dd/MMM/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "#";

			// Uses the same date format and strict comparison as MoveRequestsOlderThanToArchive.
			// Running that copy first and then this delete with the same date therefore removes
			// exactly the copied rows, as long as the table does not change in between.
			return "delete from request WHERE StartTime < " + dateString;
		}

		/// <summary>
		/// deletes all archived requests older than datetime based on request START TIME
		/// </summary>
		public static string DeleteArchivedRequestsOlderThan(System.DateTime date)
		{
			string dateString = "";
			dateString = "#" + date.ToString("dd/MMM/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "#";

			return "delete from request_archive WHERE StartTime < " + dateString;
		}		

		/// <summary>
		/// gets all requests that are hanging and need to move into Termination sequence
		/// </summary>
		public static string HangingOrTerminationRequestedRequests(int runningStatus, System.DateTime hangDateCompare)
		{
			String dateString = "";
			dateString = "#" + hangDateCompare.ToString("dd/MMM/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "#";
			// Returns running requests on this machine that either started before hangDateCompare
			// or have RequestTerminate set to -1, which is Access's value for True; requests owned
			// by other process servers are never selected.
			return "select * from request WHERE ((status = " + runningStatus.ToString() + " and StartTime < " + dateString + ") or (RequestTerminate = -1 and status = " + runningStatus.ToString() + ")) and ProcessServer = '" + System.Environment.MachineName + "'";
		}

		

		/// <summary>
		/// Executes a Sweep to kill any hanging shelled requests
		/// </summary>
		public static string KillHangingShelledRequests(int shelledStatus, int terminatedStatus)
		{
			// & is Access's string concatenation operator, so the note is appended to any existing
			// ErrDescription rather than replacing it.
			return "UPDATE request SET status = " + terminatedStatus.ToString() + ", ErrDescription = ErrDescription & 'Request terminated by service startup process - shelled request disconnected' WHERE status =" + shelledStatus.ToString() + " AND ProcessServer = '" + System.Environment.MachineName + "'"; 

		}

		/// <summary>
		/// Sets the status of a request
		/// </summary>
		/// <param name="requestID"></param>
		/// <param name="newStatus"></param>
		public static string ChangeRequestStatus(int requestID, int newStatus)
		{
			return "UPDATE request SET status = " + newStatus.ToString() + " WHERE id =" + requestID.ToString();
		}


		public static string TerminateRequest(int requestID, int terminateStatus, string errorDescription)
		{
			// errorDescription must not be null, because Replace is called on it; the new text
			// overwrites any earlier ErrDescription.
			return "UPDATE request SET status = " + terminateStatus.ToString() + ", ErrDescription = '" + errorDescription.Replace("'", "''") + "' WHERE id = " + requestID.ToString(); 

		}
		#endregion

		#region Tenants and Tenant Databases
		public static string GetTenants()
		{
			return "select * from tenant";
		}

		public static string GetTenantDBConnectionDetails(int tenantID)
		{
			return "select * from tenant_conn_cache where tenant_id = " + tenantID.ToString();
		}
		#endregion

		#region Evdavia Queue Handler Info Retrieval

		public static string GetBusyRequestsCount(int runningStatus, int shelledStatus)
		{
			// Counts the requests on this machine that are in either the running or the shelled
			// status.
			return "SELECT count(*) from request WHERE status in (" + runningStatus.ToString() + "," + shelledStatus.ToString() + ") AND ProcessServer = '" + System.Environment.MachineName + "'";
		}
		#endregion

		#region Get Connection 
		public static string GetConnections()
		{
			return "select * from connection_info;";
		}

		public static string GetConnections(string Name)
		{
			// Quotes in the name are doubled. A null name becomes a null argument, which
			// string.Format writes as nothing, giving name = ''.
			return string.Format("select * from connection_info where name = '{0}';", Name == null ? null : Name.Replace("'", "''"));
		}

		public static string GetConnections(int ID)
		{
			// ID is numeric, so it goes into the statement without quotes.
			return string.Format("select * from connection_info where id = {0};", ID.ToString());
		}
		#endregion
	}
}

using Evdavia.NET.Types;
using System.Collections.Generic;

namespace Evdavia.NET.Interfaces
{
	/// <summary>
	/// Instance of a repository.
	/// </summary>
	public interface IRepository
	{
		/// <summary>
		/// Gets a list of folders based on the search expression.
		/// </summary>
		FolderCollection Folders { get; }

		/// <summary>
		/// Gets a list of reports based on the search expression.
		/// </summary>
		ReportCollection Reports { get; }

		/// <summary>
		/// Gets a list of reports that have been published.
		/// </summary>
		ReportCollection PublishedReports { get; }

		/// <summary>
		/// Gets a list of cube reports based on the search expression.
		/// </summary>
		ReportCollection CubeReports { get; }

		/// <summary>
		/// Gets a list of cube reports that have been published.
		/// </summary>
		ReportCollection PublishedCubeReports { get; }

		/// <summary>
		/// Gets a list of ETLs based on the search expression.
		/// </summary>
		ReportCollection ETLs { get; }

		/// <summary>
		/// Gets a list of ETLs that have been published.
		/// </summary>
		ReportCollection PublishedETLs { get; }

		/// <summary>
		/// Get all requests in the repository.
		/// </summary>
		RequestCollection Requests { get; }

		/// <summary>
		/// Get all pending requests in the repository.
		/// </summary>
		RequestCollection PendingRequests { get; }

		/// <summary>
		/// Get all requests in the repository.
		/// </summary>
		RequestCollection UserRequests { get; }

		/// <summary>
		/// Gets a list of requests in the repository waiting to be delivered via a shell process
		/// </summary>
		RequestCollection ShelledRequests { get; }

		/// <summary>
		/// Get all the tenants.
		/// </summary>
		TenantCollection Tenants { get; }

		/// <summary>
		/// Get the current repository connections.
		/// </summary>
		/// <returns>List of connections</returns>
		ConnectionCollection Connections();

		/// <summary>
		/// Get the current repository connections filtered on the name.
		/// </summary>
		/// <param name="Name">Name of the connection.</param>
		/// <returns>List of connections</returns>
		ConnectionCollection Connections(string Name);

		/// <summary>
		/// Get the current repository connections filtered on the id.
		/// </summary>
		/// <param name="ID">ID of the connection.</param>
		/// <returns>List of connections</returns>
		ConnectionCollection Connections(int ID);

		/// <summary>
		/// Get all reports of a specific type and system code 
		/// </summary>
		/// <param name="SystemCode">SystemCode of the reports to find </param>
		/// <param name="Type">Type of reports (Report,Cube) to  to find</param>
		/// <returns>ReportCollection</returns>
		ReportCollection ReportsByType(string SystemCode, string Type);

		/// <summary>
		/// The default connection on the report.
		/// </summary>
		IDatabaseConnectionDetails AutoConnection { get; }

		/// <summary>
		/// Logon userid for security.
		/// </summary>
		string User { get; set; }

		/// <summary>
		/// Not to be used for normal users.
		/// </summary>
		string Password { set; }

		/// <summary>
		/// Integer of the maintenance level.
		/// </summary>
		int UserLevel { get; set; }

		/// <summary>
		/// Server message
		/// </summary>
		string ReportMaintenanceLevel { get; set; }

		/// <summary>
		/// The tenant on which to query
		/// </summary>
		string TenantCode { get; set; }

		/// <summary>
		/// Culture code
		/// </summary>
		string CultureCode { get; set; }

		/// <summary>
		/// Logon.
		/// </summary>
		/// <param name="User">Username</param>
		/// <param name="Password">Plain text password</param>
		void Logon(string User, string Password);

		/// <summary>
		/// Is security turned on on this repository
		/// </summary>
		/// <returns>Bool</returns>
		bool IsSecurityOn();

		/// <summary>
		/// Does a user exist within the repository security subsystem?
		/// </summary>
		/// <param name="TenantCode">Tenant</param>
		/// <param name="Username">A username.</param>
		/// <param name="Password">A password.</param>
		/// <param name="ReturnMessage">Return message explanation of the state.</param>
		/// <returns></returns>
		bool CheckUserExists(string TenantCode, string Username, string Password, ref string ReturnMessage);

		/// <summary>
		/// The application to which the report belongs.
		/// </summary>
		IApplication Application { get; }

		/// <summary>
		/// Move all requests into the request archive irrespective of success or failure.
		/// </summary>
		/// <param name="numberOfDays">Number of days for which the requests are to be preserved in the request table</param>
		void ArchiveRequestsOlderThan(int numberOfDays);

		/// <summary>
		/// Purge old archives on System Tenant
		/// </summary>
		/// <param name="numberOfDays">Request archivies older that this</param>
		void PurgeArchivedRequestsOlderThan(int numberOfDays);

		/// <summary>
		/// Move all requests into the request archive irrespective of success or failure.
		/// </summary>
		/// <param name="limit">Allowable request rows to exist in the table</param>
		void ApplyRequestTableLimit(int limit);

		/// <summary>
		/// Move all requests into the request archive irrespective of success or failure.
		/// </summary>
		/// <param name="limit">Allowable request rows to exist in the table</param>
		void ApplyRequestArchiveTableLimit(int limit);

		/// <summary>
		/// Get the requests that have been busy for more than a specified time,
		/// or that have been flagged for termination.
		/// </summary>
		/// <param name="hangingForMoreThanMinutes">Integer period of time - all other requests are returned</param>
		/// <returns>Collection of requests</returns>
		RequestCollection HangingRequestsOrTerminationRequested(int hangingForMoreThanMinutes);

		/// <summary>
		/// Kill hanging requests that the system monitor has not been able to terminate!
		/// </summary>
		void KillHangingShelledRequests();

		/// <summary>
		/// Change the status of a RunningRequest.
		/// </summary>
		/// <param name="requestID">The ID of the request.</param>
		/// <param name="newStatus">New status of the [Request ID]</param>
		void ChangeRequestStatus(int requestID, eRequestStatus newStatus);

		/// <summary>
		/// Terminate a shelled request.
		/// </summary>
		/// <param name="requestID">Request ID</param>
		/// <param name="errorDescription">Error Description</param>
		void TerminateRequest(int requestID, string errorDescription);

		/// <summary>
		/// Count the number of requests that are waiting or running.
		/// </summary>
		/// <returns>Count of busy requests waiting or running</returns>
		int BusyRequestCount();

		/// <summary>
		/// Import a report into the repository.
		/// </summary>
		/// <param name="importFile">The package name.</param>
		/// <param name="connectionID">The connection ID from within the repository.</param>
		/// <param name="folderName">The folder name where the report should go.</param>
		void ImportReport(string importFile, long connectionID, string folderName);

		/// <summary>
		/// Import a report into the repository.
		/// </summary>
		/// <param name="importFile">The package name.</param>
		/// <param name="connectionName">The connection namefrom within the repository.</param>
		/// <param name="folderName">The folder name where the report should go.</param>
		void ImportReport(string importFile, string connectionName, string folderName);

		/// <summary>
		/// Delete a report from the current repository folder.
		/// </summary>
		/// <param name="ID">The ID of the report to delete.</param>
		void DeleteReport(int ID);

		/// <summary>
		/// Delete a report entry from the current repository folder.
		/// </summary>
		/// <param name="ID">The ID of the report to delete</param>
		/// <param name="DeleteContainer">Delete the container with the report.</param>
		void DeleteReport(int ID, bool DeleteContainer);

		/// <summary>
		/// Delete a report entry from the current repository folder.
		/// </summary>
		/// <param name="ID">The ID of the report to delete.</param>
		/// <param name="DeleteContainer">Delete the container with the report.</param>
		/// <param name="DeleteSubReports">Delete all ETLs or Cubes based on the report.</param>
		void DeleteReport(int ID, bool DeleteContainer, bool DeleteSubReports);

		/// <summary>
		/// Bulk delete all reports of a specific type and revision in a system
		/// </summary>
		/// <param name="SystemCode">SystemCode of the reports to delete</param>
		/// <param name="ReportType">Type of reports (Report,Cube,etc) to delete</param>
		/// <param name="Revision">Revision of reports to delete</param>
		void DeleteReports(string SystemCode, string ReportType, int Revision);

		/// <summary>
		/// Backup the repository.
		/// </summary>
		/// <param name="backupFile">The target file in which the backup file will be saved.</param>
		void Backup(string backupFile);

		/// <summary>
		/// Restore the repository.
		/// </summary>
		/// <param name="backupFile">The backup zip file used to restore to an existing destination</param>
		void Restore(string backupFile);

		/// <summary>
		/// File path on the server.
		/// </summary>
		string Path { get; }

		/// <summary>
		/// Delete the repository from the file system.
		/// </summary>
		void Delete();
	}
}

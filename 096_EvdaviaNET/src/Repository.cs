using System;
using System.IO;

using Evdavia.NET.Interfaces;
using Evdavia.NET.Types;
using Evdavia.NET.Integration.Interfaces;

namespace Evdavia.NET
{
	/// <summary>
	/// The EvdaviaRepository Class provides methods for working with reports designed with the Evdavia reporting tool.
	/// </summary>

	public class Repository : EvdaviaObject, Interfaces.IRepository
	{
		#region Delegates and Events

		public delegate void BackedUpEventHandler();
		public event BackedUpEventHandler BackedUp;

		public delegate void ContainerDeletedEventHandler(int ID, string Name);
		public event ContainerDeletedEventHandler ContainerDeleted;

		public delegate void DeletedEventHandler();
		public event DeletedEventHandler Deleted;

		public delegate void ImportingReportEventHandler(string FileName);
		public event ImportingReportEventHandler ImportingReport;

		public delegate void ReportDeletedEventHandler(int ID, string Name);
		/// <summary>
		/// Indicates a report has been deleted. Contains the report's ID and full name.
		/// </summary>
		public event ReportDeletedEventHandler ReportDeleted;

		/// <summary>
		/// Indicates a report import has completed. Contains the full file name.
		/// </summary>
		public delegate void ReportImportedEventHandler(string FileName);
		public event ReportImportedEventHandler ReportImported;

		public delegate void ReportTemplateDeletedEventHandler(string FileName);
		public event ReportTemplateDeletedEventHandler ReportTemplateDeleted;

		public delegate void RestoredEventHandler();
		public event RestoredEventHandler Restored;

		#endregion

		/// <summary>
		/// Returns the Application that contains this Repository.
		/// </summary>
		public IApplication Application
		{
			get
			{
				// Parent is cast without a type check, so a parent that is not an IApplication
				// throws InvalidCastException here rather than yielding null.
				if(this.Parent != null)
				{
					return (IApplication)this.Parent;
				}
				else
				{
					return null;
				}
			}
		}

		/// <summary>
		/// Returns the folder path that corresponds to the current repository.
		/// </summary>
		public string Path
		{
			get
			{
				return InternalConnectivity.RepositoryLocation.GetRepositoryFolderLocation();
			}
		}

		/// <summary>
		/// Logs onto the repository using a User and Password.
		/// </summary>
		/// <param name="User">The User to log on with.</param>
		/// <param name="Password">The password for the user.</param>
		public void Logon(string User, string Password)
		{
			// Logon only stores the credentials in the shared session state; no authentication
			// happens here, so call CheckUserExists to validate them.
			this.User = User;
			this.Password = Password;
		}

		/// <summary>
		/// Checks if the security is on.
		/// </summary>
		public bool IsSecurityOn()
		{
			// Every repository read and action first makes sure the metadata store exists for the
			// current session variables, so callers need no separate setup call.
			InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
			
			return InternalObjects.ObjectDataInterface.GetIsSecurityOn(this);
		}

		/// <summary>
		/// Checks if the user exists and also authenticates.
		/// </summary>
		/// <param name="TenantCode">The TenantCode value of the user in question.</param>
		/// <param name="Username">The Username of the user in question.</param>
		/// <param name="Password">The Password of the user in question.</param>
		/// <param name="ReturnMessage">Returns a more detailed status message of the check result.</param>
		public bool CheckUserExists(string TenantCode, string Username, string Password, ref string ReturnMessage)
		{
			InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
			
			return InternalObjects.ObjectDataInterface.IsUserAuthenticated(this, TenantCode, Username, Password, ref ReturnMessage);
		}
		
		/// <summary>
		/// Sets or Gets the currently logged on user.
		/// </summary>
		public string User
		{
			get
			{
				// User, Password, UserLevel, ReportMaintenanceLevel, TenantCode and CultureCode
				// all read and write GlobalSessionState, so every Repository instance shares and
				// overwrites the same values.
				return GlobalSessionState.SystemUser;
			}
			set
			{
				GlobalSessionState.SystemUser = value;
			}
		}

        /// <summary>
        /// Password has no getter; once set, it can only be read back through
        /// GlobalSessionState.SystemUserPassword.
        /// </summary>
        public string Password
        {
            set
            {
                GlobalSessionState.SystemUserPassword = value;
            }
        }
		
		/// <summary>
		/// Sets or Gets the User Level of the currently logged on user.
		/// </summary>
		public int UserLevel
		{
			get
			{
				return GlobalSessionState.UserLevel;
			}
			set
			{
				GlobalSessionState.UserLevel = value;
			}
		}

		public string ReportMaintenanceLevel
		{
			get
			{
				return GlobalSessionState.ReportMaintenanceLevel;
			}
			set
			{
				GlobalSessionState.ReportMaintenanceLevel = value;
			}
		}

		/// <summary>
		/// Sets or Gets the TanentCode.
		/// </summary>
		public string TenantCode
		{
			get
			{
				return GlobalSessionState.TenantCode;
			}
			set
			{
				GlobalSessionState.TenantCode = value;
			}
		}

		/// <summary>
		/// Sets or Gets the LanguageCode.
		/// </summary>
		public string CultureCode
		{
			get
			{
				return GlobalSessionState.CultureCode;
			}
			set
			{
				GlobalSessionState.CultureCode = value;
			}
		}
		
		/// <summary>
		/// Returns a collection containing all the tenants in repository.
		/// </summary>
		public TenantCollection Tenants
		{
			get
			{
				InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
				return InternalObjects.ObjectDataInterface.GetTenants(this);
			}
		}

		/// <summary>
		/// Returns a collection of all the folders in the repository.
		/// </summary>
		public FolderCollection Folders
		{
			get
			{
				InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
				return InternalFolderObjects.ObjectFolderDataInterface.GetFolderObjects(this);
			}
		}

		/// <summary>
		/// Returns all Standard Reports.
		/// </summary>
		public ReportCollection Reports
		{
			get
			{
				InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
				// Reports passes four false flags and empty type and system-code filters; each
				// listing property below differs only in which of these flags it sets.
				return InternalObjects.ObjectDataInterface.GetReportObjects(this, false, false, false, false, "", "");
			}
		}

		/// <summary>
		/// Returns all Standard Reports that have been published.
		/// </summary>
		public ReportCollection PublishedReports
		{
			get
			{
				InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
				return InternalObjects.ObjectDataInterface.GetReportObjects(this, true, false, false, true, "", "");
			}
		}

		/// <summary>
		/// Returns all Cube type Reports
		/// </summary>
		public ReportCollection CubeReports
		{
			get
			{
				InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
				return InternalObjects.ObjectDataInterface.GetReportObjects(this, false, true, false, true, "", "");
			}
		}

		/// <summary>
		/// Returns all Cube type Reports that have been published
		/// </summary>
		public ReportCollection PublishedCubeReports
		{
			get
			{
				InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
				return InternalObjects.ObjectDataInterface.GetReportObjects(this, true, true, false, true, "", "");
			}
		}

		/// <summary>
		/// Returns all reports with a ReportType equal to the Type parameter.
		/// </summary>
		/// <param name="Type">It must be one of the valid report types.</param>
		public ReportCollection ReportsByType(string SystemCode, string Type)
		{
			InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
			// Type and SystemCode are passed in the reverse order of this method's parameters to
			// match GetReportObjects.
			return InternalObjects.ObjectDataInterface.GetReportObjects(this, false, false, false, false, Type, SystemCode);
		}

		/// <summary>
		/// Returns all Standard ETLs.
		/// </summary>
		public ReportCollection ETLs
		{
			get
			{
				InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
				return InternalObjects.ObjectDataInterface.GetReportObjects(this, false, false, true, false, "", "");
			}
		}

		/// <summary>
		/// Returns all Standard ETLs that have been published
		/// </summary>
		public ReportCollection PublishedETLs
		{
			get
			{
				InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
				return InternalObjects.ObjectDataInterface.GetReportObjects(this, true, false, true, false, "", "");
			}
		}

		public ConnectionCollection Connections(int ID)
		{
			InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
			// Connections takes -1 as "no ID filter" and null as "no name filter"; the
			// parameterless overload passes both and returns every connection.
			return InternalObjects.ObjectDataInterface.GetConnections(this, ID, null);
		}

		public ConnectionCollection Connections(string Name)
		{
			InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
			return InternalObjects.ObjectDataInterface.GetConnections(this, -1, Name);
		}

		public ConnectionCollection Connections()
		{
			InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
			return InternalObjects.ObjectDataInterface.GetConnections(this, -1, null);
		}

        /// <summary>
        /// Cached for the life of this Repository, so later changes to tenant, user, culture or
        /// session variables do not refresh AutoConnection.
        /// </summary>
        DatabaseConnection autoConnection = null;

        public IDatabaseConnectionDetails AutoConnection
        {
            get
            {
                // The integrator must have the license library loaded and the tenant, user,
                // culture and session variables set before its connection details are read.
                if (autoConnection == null)
                {
                    eConnectionTypes value;
                    Evdavia.NET.Integration.SDK.Integrator integrator = new Evdavia.NET.Integration.SDK.Integrator();
                    integrator.LoadLicenseIntegrationLibrary(GlobalSessionState.CorePath);
                    integrator.TenantCode = GlobalSessionState.TenantCode;
                    integrator.SystemUser.User = GlobalSessionState.SystemUser;
                    integrator.LanguageCode = GlobalSessionState.CultureCode;
                    // With no session variables the integrator is still used, only without any
                    // added.
                    if (GlobalSessionState.SessionVariables != null)
                    {
                        foreach (SessionVariable svar in GlobalSessionState.SessionVariables.Values)
                        {
                            integrator.AddSessionVariable(svar.Name, svar.Value, svar.VisibleAsSystemVariable);
                        }
                    }

                    value = integrator.DatabaseConnectionDetails.ConnectionType;
                    // Only the connection type is copied into the cached connection; no other
                    // connection details are taken from the integrator.
                    autoConnection = new DatabaseConnection();
                    autoConnection.ConnectionType = value;

                    integrator = null;
                }
                return autoConnection;
            }
        }
        #region Request Routines

        /// <summary>
		/// Retrieves all requests
		/// </summary>
		public RequestCollection Requests
		{
			get
			{
				InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
				// Every request listing is filtered to the current User, so a changed User changes
				// what these properties return.
				return InternalRequestObjects.RequestObjectDataInterface.GetRequestObjects(this, eRequestStatus.All, this.User, null);
			}
		}

		/// <summary>
		/// Retrieves a collection of pending requests
		/// </summary>
		public RequestCollection PendingRequests
		{
			get
			{
				InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
				return InternalRequestObjects.RequestObjectDataInterface.GetRequestObjects(this, eRequestStatus.Pending, this.User, null);
			}
		}

		/// <summary>
		/// Retrieves a collection of running requests, other than the current, that the executing Client or Service has started.
		/// </summary>
		public RequestCollection ShelledRequests
		{
			get
			{
				InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
				return InternalRequestObjects.RequestObjectDataInterface.GetRequestObjects(this, eRequestStatus.ShellExecuted, this.User, null);
			}
		}

		/// <summary>
		/// Retrieves a collection of all requests that are not yet completed or terminated.
		/// </summary>
		public RequestCollection UserRequests
		{
			get
			{
				InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
				// UserRequests, PendingRequests and RunningRequests make the same Pending query
				// and return the same set.
				return InternalRequestObjects.RequestObjectDataInterface.GetRequestObjects(this, eRequestStatus.Pending, this.User, null);
			}
		}

		/// <summary>
		/// Archives all requests that are older than the given number of days.
		/// </summary>
		/// <param name="numberOfDays">Number of days representing than threshold from which all the requests would be archived.</param>
		public void ArchiveRequestsOlderThan(int numberOfDays)
		{
			InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
			// Archive, purge, limit and kill calls read Application.CorePath, which throws
			// NullReferenceException when this Repository has no parent.
			InternalRequestObjects.RequestObjectDataInterface.ArchiveRequestsOlderThan(this, ((Application)this.Application).CorePath, numberOfDays);
		}

		/// <summary>
		/// Purges all requests from the archive that are older than the given number of days.
		/// </summary>
		/// <param name="numberOfDays">Number of days representing than threshold from which all the archived requests would be purged.</param>
		public void PurgeArchivedRequestsOlderThan(int numberOfDays)
		{
			InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
			InternalRequestObjects.RequestObjectDataInterface.PurgeRequestsArchiveOlderThan(this, ((Application)this.Application).CorePath, numberOfDays);
		}

		/// <summary>
		/// Applies the requests table limit i.e. atmost 'limit' number of rows will be maintained in the 
		/// requests table at any given point of time. Old requests (corresponding to least rows) will be 
		/// sent to archive table to honor the limit.
		/// </summary>
		/// <param name="limit">The requests table row threshold.</param>
		public void ApplyRequestTableLimit(int limit)
		{
			InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
			InternalRequestObjects.RequestObjectDataInterface.ApplyRequestTableLimit(this, ((Application)this.Application).CorePath, limit);
		}

		/// <summary>
		/// Applies the requests archive table limit i.e. atmost 'limit' number of rows will be maintained in the 
		/// requests archive table at any given point of time. Old request remnants (corresponding to least rows) 
		/// will be purged to honor the limit.
		/// </summary>
		/// <param name="limit">The requests archive table row threshold.</param>
		public void ApplyRequestArchiveTableLimit(int limit)
		{
			InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
			InternalRequestObjects.RequestObjectDataInterface.ApplyRequestArchiveTableLimit(this, ((Application)this.Application).CorePath, limit);
		}

		/// <summary>
		/// Retrieves a collection of running requests, other than the current, that the executing Client or Service has not yet completed.
		/// </summary>
		public RequestCollection RunningRequests()
		{
			InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
			return InternalRequestObjects.RequestObjectDataInterface.GetRequestObjects(this, eRequestStatus.Pending, this.User, null);
		}

		/// <summary>
		/// Retrieves a collection of all the requests that are:
		/// "a. Stuck in the ShellExecuted status for more than specified minutes"
		///													OR
		/// "b. RequestTerminate has been set to 1 for more than specified minutes".
		/// </summary>
		public RequestCollection HangingRequestsOrTerminationRequested(int hangingForMoreThanMinutes)
		{
			InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
			// The cutoff uses local time; for example, 30 selects requests hanging or flagged for
			// termination since before now minus 30 minutes. A negative value moves the cutoff
			// into the future.
			DateTime ts = DateTime.Now.AddMinutes(-hangingForMoreThanMinutes);
			return InternalRequestObjects.RequestObjectDataInterface.GetHangingRequestsOrTerminationRequestedRequestObjects(this, ts);
		}

		/// <summary>
		/// Kills all the shell executed requests that are hanging
		/// </summary>
		public void KillHangingShelledRequests()
		{
			InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
			InternalRequestObjects.RequestObjectDataInterface.KillHangingShelledRequests(this, ((Application)this.Application).CorePath);
		}

		/// <summary>
		/// Changes the status of a given request to a given status.
		/// </summary>
		public void ChangeRequestStatus(int requestID, eRequestStatus newStatus)
		{
			InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
			InternalRequestObjects.RequestObjectDataInterface.ChangeRequestStatus(this, requestID, newStatus);
		}

		/// <summary>
		/// Terminates a given request with a defined error status and the error description.
		/// </summary>
		public void TerminateRequest(int requestID, string errorDescription)
		{
			InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
			InternalRequestObjects.RequestObjectDataInterface.TerminateRequest(this, requestID, errorDescription);
		}

		/// <summary>
		/// Returns the count of requests that are busy (Pending), not complete.
		/// </summary>
		public int BusyRequestCount()
		{
			InternalConnectivity.Connectivity.EnsureMetaDataExists(GlobalSessionState.SessionVariables);
			return InternalRequestObjects.RequestObjectDataInterface.GetBusyRequestCount(this);
		}

		#endregion

		/// <summary>
		/// Backs up the Evdavia Repository's Metadata & Storage to the path specified in 
		/// the backupFile parameter.
		/// </summary>
		/// <param name="backupFile">The full path to backup the repository to.</param>
		public void Backup(string backupFile)
		{
			// BackedUp is raised only after Backup returns; if the backup throws, the event does
			// not fire.
			BackupRoutines backup = new BackupRoutines();
			backup.Backup(backupFile);
			if(BackedUp != null)
			{
				BackedUp();
			}
		}

		/// <summary>
		/// Restores the Evdavia Repository's Metadata & Storage from the path specified in 
		/// the backupFile parameter. It will replace the entire contents of the folder.
		/// </summary>
		/// <param name="backupFile">The full path of the backup to restore from.</param>
		public void Restore(string backupFile)
		{
			BackupRoutines backup = new BackupRoutines();
			// Restore replaces the repository contents, and Restored fires only after it completes
			// without throwing.
			backup.Restore(backupFile);
			if(Restored != null)
			{
				Restored();
			}
		}

		/// <summary>
		/// Kept as a field only while one deletion runs; its events are forwarded to this
		/// Repository's events and it is cleared once the deletion completes.
		/// </summary>
		ReportDeletions del;
		/// <summary>
		/// Deletes a report by ID. Any ETLs that are output targets will be removed too.
		/// </summary>
		/// <param name="ID">The ID of the report to delete.</param>
		/// <param name="DeleteContainer">Flag that determines whether to delete the Report Container too.</param>
		/// <param name="DeleteSubReports">Flag that determines whether to delete SubReports of the given Report.</param>
		public void DeleteReport(int ID, bool DeleteContainer, bool DeleteSubReports)
		{
			// A new ReportDeletions is built for each call against the current repository
			// location's connection string, so handlers are never attached twice to the same
			// instance.
			del = new ReportDeletions(InternalConnectivity.Connectivity.ConnectionString(InternalConnectivity.RepositoryLocation.GetLocation(this)));
			del.ReportDeleted += new ReportDeletions.ReportDeletedEventHandler(del_ReportDeleted);
			del.ContainerDeleted += new ReportDeletions.ContainerDeletedEventHandler(del_ContainerDeleted);
			del.ReportTemplateDeleted += new ReportDeletions.ReportTemplateDeletedEventHandler(del_ReportTemplateDeleted);
			del.DeleteReport(ID, DeleteContainer, DeleteSubReports);
			del = null;
		}

		private void del_ReportTemplateDeleted(string FileName)
		{
			if(ReportTemplateDeleted != null)
			{
				ReportTemplateDeleted(FileName);
			}
		}

		private void del_ContainerDeleted(int ID, string Name)
		{
			if(ContainerDeleted != null)
			{
				ContainerDeleted(ID, Name);
			}
		}
		private void del_ReportDeleted(int ID, string Name)
		{
			if(ReportDeleted != null)
			{
				ReportDeleted(ID, Name);
			}
		}

		/// <summary>
		/// Deletes a report by ID.
		/// </summary>
		/// <param name="ID">The ID of the report to delete.</param>
		/// <param name="DeleteContainer">Flag that determines whether to delete all the reports inside Report Container too.</param>
		public void DeleteReport(int ID, bool DeleteContainer)
		{
			this.DeleteReport(ID, DeleteContainer, false);
		}

		/// <summary>
		/// Deletes only the report, corresponding to the ID parameter, but not its container.
		/// </summary>
		/// <param name="ID">The ID of the report to delete.</param>
		public void DeleteReport(int ID)
		{
			this.DeleteReport(ID, false, false);
		}

		/// <summary>
		/// Deletes a set of reports provided with a SystemCode.
		/// </summary>
		/// <param name="SystemCode">The SystemCode that the reports need to belong to.</param>
		/// <param name="ReportType">The type of reports to delete.</param>
		/// <param name="Revision">The revision of reports to delete.</param>
		public void DeleteReports(string SystemCode, string ReportType, int Revision)
		{
			int ID;
			// Every matching report of the given revision is deleted together with its container
			// and sub-reports.
			foreach(Report r in this.ReportsByType(SystemCode, ReportType))
			{
				if(r.Revision == Revision)
				{
					// Report.ID is converted to int here, so an ID beyond the Int32 range throws
					// OverflowException.
					ID = Convert.ToInt32(r.ID);
					this.DeleteReport(ID, true, true);
				}
			}
		}

		/// <summary>
		/// Deletes the repository and resets its contents to that of a clean install. <br/>
		/// Any files found in the repository folder location will be deleted including resource
		/// charts and branding folders. Use this method with extreme care.
		/// </summary>
		public void Delete()
		{
			// Deleted is raised only when DeleteDirectoryContents reports success; on a false
			// result the call returns silently.
			if(CommonRoutines.DeleteDirectoryContents(this.Path))
			{
				if(this.Deleted != null)
				{
					Deleted();
				}
			}
		}

		/// <summary>
		/// Imports an Evdavia4 Report or Cube Report, found in the specified file path, to the current repository.
		/// </summary>
		/// <param name="importFile">Full path to the file to import, must be retrieved with File.OpenFileDialog() method.</param>
		/// <param name="connectionID">The ConnectionID of the destination data source.</param>
		/// <param name="folderName">The name of the folder, which will now contain the imported report. It is an optional parameter.</param>
		public void ImportReport(string importFile, long connectionID, string folderName)
		{
			string repository = InternalConnectivity.RepositoryLocation.GetLocation(this);
			string repTemplates = InternalConnectivity.RepositoryLocation.GetTemplatesFolderLocation();	

			bool bIsNewVersion = true;
			string reportGroup = "";
			string folderCode = "";
			bool suppressProgressWindow = true;
			object objPLRepOut = null;
			Type pLRepOutType = null;
			string plRepOutAssembly = "ObvoLor.PLRepOut, ObvoLor";
			int iEvdavia4RId = 0;
			string sNewRepName = "";

			// The existence check runs on importFile; the path of the expander (UR\expand.exe),
			// which unpacks a compressed file, goes to ImportReport as a separate argument.
			string expandedPath = GlobalSessionState.ExpandFilePath();
			// The check happens before any reflection work, so a missing file fails without the
			// import library being loaded.
			if (!File.Exists(importFile))
				throw new Exception("The file " + importFile + " does not exist");

			try
			{
				// The import library is late-bound by name, so the ObvoLor assembly must be
				// resolvable at run time and a missing member fails only when invoked.
				objPLRepOut = SharedReflectionRoutines.GetNETLibrary(plRepOutAssembly, ref pLRepOutType);
				pLRepOutType.InvokeMember("ConnectionString", System.Reflection.BindingFlags.SetProperty, null, objPLRepOut,
										  new object[] {
														   InternalConnectivity.Connectivity.ConnectionString(repository)
													   }); 

				// The progress window is suppressed both on the object and in the call arguments,
				// so the import does not open any UI.
				pLRepOutType.InvokeMember("SuppressProgressWindow", System.Reflection.BindingFlags.SetProperty, null, objPLRepOut,
					new object[] {
									 suppressProgressWindow
								 });

                if (ImportingReport != null)
                    ImportingReport(importFile);
                // Arguments are positional and must match the late-bound ImportReport signature
                // exactly; folderCode and reportGroup are always empty, and the new-version flag
                // is always true.
                pLRepOutType.InvokeMember("ImportReport", System.Reflection.BindingFlags.InvokeMethod, null, objPLRepOut, new object[] { 
					(int)connectionID,
					repTemplates,
					folderCode,
					reportGroup,
					importFile,
					folderName,
					bIsNewVersion,
					expandedPath,
					iEvdavia4RId,
					sNewRepName,
					suppressProgressWindow});
                if (ReportImported != null)
                    ReportImported(importFile);
			}
			catch(Exception exc)
			{
				// Rethrowing with "throw exc" resets the exception's stack trace to this line.
				throw exc;
			}
			finally
			{
				objPLRepOut = null;
				pLRepOutType = null;
				// The reflected import object is released and a full garbage collection is forced
				// after every import, successful or not.
				GC.Collect();
			}
		}

		/// <summary>
		/// Imports an Evdavia4 Report or Cube Report, found in the specified file path, to the current repository.
		/// </summary>
		/// <param name="importFile">Full path to the file to import, must be retrieved with File.OpenFileDialog() method.</param>
		/// <param name="connectionName">The Name of the destination data source.</param>
		/// <param name="folderName">The name of the folder, which will now contain the imported report. It is an optional parameter.</param>
		public void ImportReport(string importFile, string connectionName, string folderName)
		{
			long connectionID = InternalObjects.ObjectDataInterface.GetConenctionID(connectionName, this);
			// Any ID of zero or below is treated as a missing connection.
			if(connectionID <= 0)
			{
				throw new Exception(string.Format("The connection [{0}] does not exist.", connectionName));
			}
			else
			{
				ImportReport(importFile, connectionID, folderName);
			}
		}
	}
}

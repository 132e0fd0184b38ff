using System;
using Evdavia.NET.Interfaces;
using Evdavia.NET.Types;

namespace Evdavia.NET
{
	/// <summary>
	/// The EvdaviaRequest class provides read only access to Evdavia Server Request data.
	/// </summary>
	public class Request : EvdaviaObject, IRequest
	{
		#region Member Variables

		/// <summary>
		/// Every field is populated by the library through internal setters; outside callers can
		/// change only TenantID.
		/// </summary>
		private eRequestStatus _Status;
		/// <summary>
		/// ExecutionSeconds is kept separately from the start and completion times and is not
		/// derived from them here.
		/// </summary>
		private long _ExecutionSeconds;
		private long _ReportId;
		private System.DateTime _TimeLogged;
		private System.DateTime _StartTime;
		private string _UserName;
		private string _UserPassword;
		private string _ParameterString;
		/// <summary>
		/// The DateTime fields are left at DateTime.MinValue until set, so an unset completion or
		/// start time reads as that value, not null.
		/// </summary>
		private System.DateTime _CompletionTime;
		private string _ExecutionStatus;
		private string _Errordetails;
		private long _ErrNumber;
		private long _InstanceID;
		private string _OutputFile;
		private string _ProcessServer;
		private long _ProcessID;
		private long _ExcelProcessID;
		/// <summary>
		/// RequestTerminate is a long flag; the hanging-request query in Repository selects
		/// requests where it has been set for longer than the given minutes.
		/// </summary>
		private long _RequestTerminate;
		private long _FileFormat;

		private string _SysApp;
		private string _SysMachine;
		private string _SysUser;
		private long _DeliveryMethod;
		private System.DateTime _ScheduledFor;
		private string _ExternalDataFile;
		private long _TenantID;
		#endregion
	
		/// <summary>
		/// Contains the Error details if the request has failed.
		/// </summary>
		public string Errordetails
		{
			get
			{
				return this._Errordetails;
			}
			internal set
			{
				this._Errordetails = value;
			} 
		}

		/// <summary>
		/// The length of time to generate/refresh the requested document / session.
		/// </summary>
		public long ExecutionSeconds
		{
			get
			{
				return this._ExecutionSeconds;
			}
			internal set
			{
				this._ExecutionSeconds = value;
			} 
		}

		/// <summary>
		/// Gets the results of the generated document when [Status] is eRequestStatus.Complete.
		/// </summary>
		public string OutputFile
		{
			get
			{
				return this._OutputFile;
			}
			internal set
			{
				this._OutputFile = value;
			}
		}

		/// <summary>
		/// The status of the document or session that has been requested. Statuses marked with an asterisk (*) are waiting for some procedure so may contain data.
		/// </summary>
		public eRequestStatus Status
		{
			get
			{
				return this._Status;
			}
			internal set
			{
				this._Status = value;
			} 
		}

	
		/// <summary>
		/// The timestamp of the completion of the current request or session
		/// </summary>
		public System.DateTime CompletionTime
		{
			get
			{
				return this._CompletionTime;
			}
			internal set
			{
				this._CompletionTime = value;
			} 
		}

	
		/// <summary>
		/// DeliveryMethod represents the envisaged result destination, whether it is ETLProcessed, WebService or Email
		/// </summary>
		public long DeliveryMethod
		{
			get
			{
				return this._DeliveryMethod;
			}
			internal set
			{
				this._DeliveryMethod = value;
			} 
		}

			
		/// <summary>
		/// The Error Code, if the document has failed the status will be 512. 
		/// </summary>
		public long ErrNumber
		{
			get
			{
				return this._ErrNumber;
			}
			internal set
			{
				this._ErrNumber = value;
			} 
		}

		/// <summary>
		/// The Excel Process ID.
		/// </summary>
		public long ExcelProcessID
		{
			get
			{
				return this._ExcelProcessID;
			}
			internal set
			{
				this._ExcelProcessID = value;
			}
		}

		/// <summary>
		/// The execution status of the report.
		/// </summary>
		public string ExecutionStatus
		{
			get
			{
				return this._ExecutionStatus;
			}
			internal set
			{
				this._ExecutionStatus = value;
			} 
		}

		public string ExternalDataFile
		{
			get
			{
				return this._ExternalDataFile;
			}
			internal set
			{
				this._ExternalDataFile = value;
			} 
		}

		/// <summary>
		/// File Format - 0 for Spreadsheet, 1 for HTML and 8 for PDF.
		/// </summary>
		public long FileFormat
		{
			get
			{
				return this._FileFormat;
			}
			internal set
			{
				this._FileFormat = value;
			}
		}

		/// <summary>
		/// Unique serialized ID.
		/// </summary>
		public long InstanceID
		{
			get
			{
				return this._InstanceID;
			}
			internal set
			{
				this._InstanceID = value;
			}
		}

		/// <summary>
		/// Parameters passed to the report.
		/// </summary>
		public string ParameterString
		{
			get
			{
				return this._ParameterString;
			}
			internal set
			{
				this._ParameterString = value;
			}
		}


		/// <summary>
		/// The Process ID.
		/// </summary>
		public long ProcessID
		{
			get
			{
				return this._ProcessID;
			}
			internal set
			{
				this._ProcessID = value;
			}
		}


		/// <summary>
		/// Server Code which processed the request.
		/// </summary>
		public string ProcessServer
		{
			get
			{
				return this._ProcessServer;
			}
			internal set
			{
				this._ProcessServer = value;
			}
		}

		/// <summary>
		/// Id of the requested report.
		/// </summary>
		public long ReportId
		{
			get
			{
				return this._ReportId;
			}
			internal set
			{
				this._ReportId = value;
			}
		}

		/// <summary>
		/// If 0 then request will terminate normally, if 1 then shutdown immediately.
		/// </summary>
		public long RequestTerminate
		{
			get
			{
				return this._RequestTerminate;
			}
			internal set
			{
				this._RequestTerminate = value;
			}
		}

		/// <summary>
		/// The timestamp of when the current request or session started.
		/// </summary>
		public System.DateTime StartTime
		{
			get
			{
				return this._StartTime;
			}
			internal set
			{
				this._StartTime = value;
			}
		}

		/// <summary>
		/// The timestamp of when the request was logged.
		/// </summary>
		public System.DateTime TimeLogged
		{
			get
			{
				return this._TimeLogged;
			}
			internal set
			{
				this._TimeLogged = value;
			}
		}

		/// <summary>
		/// The account user at whose security the user started this request.
		/// </summary>
		public string UserName
		{
			get
			{
				return this._UserName;
			}
			internal set
			{
				this._UserName = value;
			}
		}

		/// <summary>
		/// The password of the account user for this report.
		/// </summary>
		public string UserPassword
		{
			get
			{
				return this._UserPassword;
			}
			// This holds the account password alongside the request and returns it to any reader
			// of the object.
			internal set
			{
				this._UserPassword = value;
			}
		}

		/// <summary>
		/// SysApp, SysMachine, SysUser columns are created for helping to debug a problem and trace it back to the process that caused the problem.
		/// </summary>
		public string SysApp
		{
			get
			{
				return this._SysApp;
			}
			internal set
			{
				this._SysApp = value;
			}
		}

		/// <summary>
		/// SysApp, SysMachine, SysUser columns are created for helping to debug a problem and trace it back to the process that caused the problem.
		/// </summary>
		public string SysMachine
		{
			get
			{
				return this._SysMachine;
			}
			internal set
			{
				this._SysMachine = value;
			}
		}

		/// <summary>
		/// SysApp, SysMachine, SysUser columns are created for helping to debug a problem and trace it back to the process that caused the problem.
		/// </summary>
		public string SysUser
		{
			get
			{
				return this._SysUser;
			}
			internal set
			{
				this._SysUser = value;
			}
		}

		/// <summary>
		/// Scheduled Time of Request.
		/// </summary>
		public System.DateTime ScheduledFor
		{
			get
			{
				return this._ScheduledFor;
			}
			internal set
			{
				this._ScheduledFor = value;
			}
		}

		/// <summary>
		/// Tenant ID
		/// </summary>
		public long TenantID
		{
			get
			{
				return this._TenantID;
			}
			// TenantID has a public setter, unlike every other property of this class.
			set
			{
				this._TenantID = value;
			}
		}  
	}
}

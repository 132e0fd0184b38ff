using System;

namespace Evdavia.NET.Interfaces
{
	/// <summary>
	/// A read-only snapshot of one logged request, such as one returned by IReport.Run or
	/// LogRequest; status changes go through IRepository.
	/// </summary>
	public interface IRequest
	{
		eRequestStatus Status { get; }
		long ExecutionSeconds { get; }
		long ReportId { get; }
		DateTime TimeLogged { get; }
		DateTime StartTime { get; }
		string UserName { get; }
		string UserPassword { get; }
		string ParameterString { get; }
		DateTime CompletionTime { get; }
		string ExecutionStatus { get; }
		string Errordetails { get; }
		long ErrNumber { get; }
		long InstanceID { get; }
		string OutputFile { get; }
		string ProcessServer { get; }
		long ProcessID { get; }
		long ExcelProcessID { get; }
		long RequestTerminate { get; }
		long FileFormat { get; }
		string SysApp { get; }
		string SysUser { get; }
		string SysMachine { get; }
		long DeliveryMethod { get; }
		DateTime ScheduledFor { get; }
		string ExternalDataFile { get; }
		long TenantID { get; }
	}

	/// <summary>
	/// The state of a report request.
	/// </summary>
	public enum eRequestStatus : int
	{
		/// <summary>
		/// Values are fixed explicitly because requests are passed around as these numbers.
		/// BusyRequestCount treats 0 and 1 (waiting, running) as busy, so don't renumber them.
		/// </summary>
		eWaiting = 0,
		eRunning = 1,
		eSuccess = 2,
		eFail = 3,
		eCancelled = 4,
		eTerminated = 5,
		eDelivered = 6,
		eShelled = 7,
		/// <summary>
		/// The names the object model uses: All (-1) asks for requests of any status; the rest
		/// are the states above.
		/// </summary>
		All = -1,
		Pending = eWaiting,
		eWait = eWaiting,
		eExecute = eRunning,
		Complete = eSuccess,
		eInvalid = eCancelled,
		eError = eTerminated,
		ShellExecuted = eShelled,
		eOutputGenInProgress = eShelled,
	}
}

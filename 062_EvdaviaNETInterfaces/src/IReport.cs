using Evdavia.NET.Types;
using System;

namespace Evdavia.NET.Interfaces
{
	/// <summary>
	/// Description of a report based on the metadata.
	/// </summary>
	public interface IReport
	{
		/// <summary>
		/// The parameters used to define the report.
		/// </summary>
		ParameterCollection Parameters { get; }

		/// <summary>
		/// Execute the report.
		/// </summary>
		/// <param name="ParameterValues">Parameters used to specfy criteria and groups</param>
		/// <returns>The request id to check status of a report USE: IRequest.Status</returns>
		int Run(params object[] ParameterValues);

		/// <summary>
		/// Execute the report.
		/// </summary>
		/// <param name="OutputFormat">Output format.</param>
		/// <param name="ParameterValues">Parameters used to specfy criteria and groups</param>
		/// <returns>The request id to check status of a report USE: IRequest.Status</returns>
		int LogRequest(long OutputFormat, params object[] ParameterValues);

		/// <summary>
		/// The folder in wich the report reside.
		/// </summary>
		IFolder Folder { get; }

		/// <summary>
		/// The repository where the parent folder and report reside.
		/// </summary>
		IRepository Repository { get; }

		/// <summary>
		/// The application.
		/// </summary>
		IApplication Application { get; }

		/// <summary>
		/// The description of the report.
		/// </summary>
		string Description { get; set; }

		/// <summary>
		/// The code of the report.
		/// </summary>
		string Code { get; set; }

		/// <summary>
		/// The module of the report.
		/// </summary>
		string MuduleCode { get; set; }

		/// <summary>
		/// The system of the report.
		/// </summary>
		string SystemCode { get; set; }

		/// <summary>
		/// Only show in finder/ built in reports when no criteria is specified.
		/// </summary>
		bool ShowOnlyWhenNoRowMasking { get; set; }

		/// <summary>
		/// Delete an individual report from the repository.
		/// </summary>
		void Delete();

		/// <summary>
		/// Delete a report from the repository, and optionally delete the container.
		/// </summary>
		/// <param name="deleteContainer">True will delete the container</param>
		void Delete(bool deleteContainer);

		/// <summary>
		/// Delete a report, optionally delete the container, and optionally delete the sub reports.
		/// </summary>
		/// <param name="deleteContainer">True will delete the container</param>
		/// <param name="deleteSubReports">True will delete the sub reports</param>
		void Delete(bool deleteContainer, bool deleteSubReports);

		/// <summary>
		/// The type of the report. RTF/XLT/CUBE/ADB/ETL
		/// </summary>
		string Type { get; set; }

		/// <summary>
		/// The revision number of the report.
		/// </summary>
		int Revision { get; set; }

		/// <summary>
		/// The report should be locked.
		/// </summary>
		bool Locked { get; set; }

		/// <summary>
		/// The report should be unlocked when copying it.
		/// </summary>
		bool UnlockReportOnCopy { get; set; }

		/// <summary>
		/// The unlock password to blank out the report.
		/// </summary>
		string UnlockPassword { get; set; }
	}
}

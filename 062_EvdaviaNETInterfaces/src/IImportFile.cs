using System;

namespace Evdavia.NET.Interfaces
{
	/// <summary>
	/// Description of a file prepartion for import into a repository.
	/// </summary>
	public interface IImportFile : IEvdaviaObject
	{
		/// <summary>
		/// Name of the report.
		/// </summary>
		string ReportName { get; set; }

		/// <summary>
		/// Version number of the report
		/// </summary>
		long Revision { get; set; }

		/// <summary>
		/// Source Container
		/// </summary>
		string SourceContainer { get; set; }

		/// <summary>
		/// Description of the company.
		/// </summary>
		string Company { get; set; }

		/// <summary>
		/// The creation date of the package
		/// </summary>
		string CreationDate { get; set; }

		/// <summary>
		/// The name of the rtf template used in the report.
		/// </summary>
		string TemplateName { get; set; }

		/// <summary>
		/// The size of the report in bytes.
		/// </summary>
		long TemplateSize { get; set; }

		/// <summary>
		/// A simple check sum of the report to ensure integrity is maintained.
		/// </summary>
		string Checksum { get; set; }

		/// <summary>
		/// The original connection string used when packaged.
		/// </summary>
		string OriginalConnection { get; set; }

		/// <summary>
		/// The connection type of the package.
		/// </summary>
		string OriginalConnectionType { get; set; }

		/// <summary>
		/// The version of Evdavia used to create the report.
		/// </summary>
		string ExportLibVersion { get; set; }

		/// <summary>
		/// Is the import file for T&L or Evdavia
		/// </summary>
		string SystemType { get; set; }

		/// <summary>
		/// The type of report.
		/// Eg: RTF,ADB,EXCEL,CUBE
		/// </summary>
		string ReportType { get; set; }

		/// <summary>
		/// The full server quailified import file path.
		/// </summary>
		string FilePath { get; set; }

		/// <summary>
		/// The folder into which the report will be imported.
		/// </summary>
		string TargetFolder { get; set; }

		/// <summary>
		/// The connection into which the report will be imported.
		/// </summary>
		string TargetConnection { get; set; }
	}
}

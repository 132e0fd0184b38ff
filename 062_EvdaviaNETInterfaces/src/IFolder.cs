namespace Evdavia.NET.Interfaces
{
	/// <summary>
	/// An instance of a repository folder.
	/// </summary>
	public interface IFolder
	{
		/// <summary>
		/// All reports in a folder.
		/// </summary>
		ReportCollection Reports { get; }

		/// <summary>
		/// All published reports in a folder.
		/// </summary>
		ReportCollection PublishedReports { get; }

		/// <summary>
		/// All cube reports in a folder.
		/// </summary>
		ReportCollection CubeReports { get; }

		/// <summary>
		/// All published cube reports in a folder.
		/// </summary>
		ReportCollection PublishedCubeReports { get; }

		/// <summary>
		/// All ETLs in a folder .
		/// </summary>
		ReportCollection ETLs { get; }

		/// <summary>
		/// All published ETLs in a folder.
		/// </summary>
		ReportCollection PublishedETLs { get; }

		/// <summary>
		/// The respository in which the parent resides.
		/// </summary>
		IRepository Repository { get; }

		/// <summary>
		/// The application that owns it all.
		/// </summary>
		IApplication Application { get; }
	}
}

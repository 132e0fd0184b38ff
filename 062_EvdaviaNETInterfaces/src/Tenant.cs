/*
 * Describes a repository tenant: its code, owning repository and application, and the database
 * connection it uses.
 */
using Evdavia.NET.Types;

namespace Evdavia.NET.Interfaces
{
	public interface ITenant
	{
		IRepository Repository { get; }
		IApplication Application { get; }
		string Code { get; set; }
		ITenantDBConnection DBConnection { get; set; }
	}

	public interface ITenantDBConnection
	{
		/// <summary>
		/// Uses the same connection type enum as IDatabaseConnectionDetails.ConnectionType.
		/// </summary>
		eConnectionTypes DBConnType { get; set; }
		string DBServer { get; set; }
		string DBCatalog { get; set; }
		string DBUser { get; set; }
		string DBPasswordEncrypted { get; set; }
	}
}

using Evdavia.NET.Types;

namespace Evdavia.NET.Interfaces
{
	/// <summary>
	/// Instance of a connection detail when creating files.
	/// </summary>
	public interface IDatabaseConnectionDetails
	{
		/// <summary>
		/// The database connection type.
		/// </summary>
		eConnectionTypes ConnectionType { get; set; }

		/// <summary>
		/// The server on which the Database resides.
		/// </summary>
		string Server { get; set; }

		/// <summary>
		/// The catalog of the db.
		/// </summary>
		string Catalog { get; set; }

		/// <summary>
		/// The user to which can logon to the DB
		/// </summary>
		string User { get; set; }

		/// <summary>
		/// The plain text password of the user.
		/// </summary>
		string Password { get; set; }
	}

	/// <summary>
	/// Connection details of a specific report
	/// </summary>
	public interface IConnection : IDatabaseConnectionDetails
	{
		/// <summary>
		/// Beyond the inherited server, catalog and login fields, a connection carries two flags.
		/// Nothing here stops both being true at once.
		/// </summary>
		bool IsAutoConnection { get; set; }
		bool IsConsolidationConnection { get; set; }
	}
}

namespace Evdavia.NET.Types
{
    /// <summary>
    /// The kinds of database connection, by their id in the repository's connection_type table;
    /// None means no type has been set.
    /// </summary>
    public enum eConnectionTypes
    {
        None = 0,
        Lookup_ixsaNix_SQLSERVER_NET_SqlClient = 1,
        Lookup_ixsaNix_SQLSERVER_OLEDB_10_0 = 2,
        Lookup_ixsaNix_SQLSERVER_9_OLEDB_Declared_SQL_Connections = 3,
        Lookup_ixsaNix_ODBC_Declared_SQL_and_Pervasive_connections = 4
    }
}

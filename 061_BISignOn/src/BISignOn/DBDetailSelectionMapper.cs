using Evdavia.NET.Types;
using BISignOn.Properties;
using IXTABEX;

namespace BISignOn
{
    /// <summary>
    /// Maps the integrated database type to the captions and entry methods of the database tab:
    /// SQL Server types take a server (picked from the network) and a typed database; ODBC types
    /// take no server and a data source name.
    /// </summary>
    internal static class DBDetailSelectionMapper
    {
        private static bool IsSQLServer(eConnectionTypes DatabaseType)
        {
            return DatabaseType == eConnectionTypes.Lookup_ixsaNix_SQLSERVER_NET_SqlClient
                || DatabaseType == eConnectionTypes.Lookup_ixsaNix_SQLSERVER_OLEDB_10_0
                || DatabaseType == eConnectionTypes.Lookup_ixsaNix_SQLSERVER_9_OLEDB_Declared_SQL_Connections;
        }

        public static string MapServerAlias(eConnectionTypes DatabaseType)
        {
            return IsSQLServer(DatabaseType) ? Resources.CaptionServer : "N/A";
        }

        public static string MapCatalogAlias(eConnectionTypes DatabaseType)
        {
            return Resources.Database;
        }

        public static DBAddFlagsEnum MapServerAddMethod(eConnectionTypes DatabaseType)
        {
            return IsSQLServer(DatabaseType) ? DBAddFlagsEnum.eSRV : DBAddFlagsEnum.eNone;
        }

        public static DBAddFlagsEnum MapCatalogAddMethod(eConnectionTypes DatabaseType)
        {
            return DatabaseType == eConnectionTypes.Lookup_ixsaNix_ODBC_Declared_SQL_and_Pervasive_connections ? DBAddFlagsEnum.eDSN : DBAddFlagsEnum.TextAdd;
        }

        /// <summary>
        /// None of the connection types is a Sage 50 company folder.
        /// </summary>
        public static bool IsSage50DatabaseType(eConnectionTypes DatabaseType)
        {
            return false;
        }

        /// <summary>
        /// The company folder of a Sage 50 data path, which is unique per company.
        /// </summary>
        public static string StripUniqueSageFolderFromPath(string Path)
        {
            return PathManipulation.StripFileFromPath(Path.TrimEnd('\\'));
        }
    }
}

using Evdavia.NET.Interfaces;
using Evdavia.NET.Integration.Interfaces;
using Evdavia.NET.Types;

namespace Evdavia.NET
{
    /// <summary>
    /// This is an initial straw man object that will play into the NET SDK as a means of appending
    /// database level connection information into the call to OpenConnection from a Pack or ReportPack.
    /// </summary>
   
    public class DatabaseConnection : IDatabaseConnectionDetails
    {
        /// <summary>
        /// Fields default to null and the first enum value until set.
        /// </summary>
        eConnectionTypes dbType;
        string dbServer;
        string dbCatalog;
        string dbUser;
        /// <summary>
        /// Held and returned as plain text.
        /// </summary>
        string dbPassword;


        public string Catalog
        {
            get
            {
                return dbCatalog;
            }
            set
            {
                dbCatalog = value;
            }
        }

        public eConnectionTypes ConnectionType
        {
            get
            {
                return dbType;
            }
            set
            {
                dbType = value;
            }
        }

        public string Password
        {
            get
            {
                return dbPassword;
            }
            set
            {
                dbPassword = value;
            }
        }

        public string Server
        {
            get
            {
                return dbServer;
            }
            set
            {
                dbServer = value;
            }
        }

        public string User
        {
            get
            {
                return dbUser;
            }
            set
            {
                dbUser = value;
            }
        }
    }
}

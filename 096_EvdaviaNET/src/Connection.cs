/*
 * Holds one set of database connection details: server, catalog, user, password and connection
 * type. Two flags mark an automatic or a consolidation connection. Every property simply reads or
 * writes its backing field, with no checks.
 */
using Evdavia.NET.Interfaces;
using Evdavia.NET.Integration.Interfaces;
using Evdavia.NET.Types;

namespace Evdavia.NET
{
    /// <summary>
    /// Implements IDatabaseConnectionDetails as well as IConnection, so one instance can be passed
    /// wherever either is expected.
    /// </summary>
    public class Connection : EvdaviaObject, IConnection, IDatabaseConnectionDetails
    {
        /// <summary>
        /// Both flags start false, and the string fields stay null until they are set.
        /// </summary>
        bool _IsAutoConnection = false;
        bool _IsConsolidationConnection = false;
        string _Catalog;

        /// <summary>
        /// Holds the enum's default zero value until ConnectionType is assigned.
        /// </summary>
        private eConnectionTypes _ConnectionType;
        string _Password;
        string _Server;
        string _User;

        public bool IsAutoConnection
        {
            get
            {
                return _IsAutoConnection;
            }

            set
            {
                _IsAutoConnection = value;
            }
        }

        public bool IsConsolidationConnection
        {
            get
            {
                return _IsConsolidationConnection;
            }

            set
            {
                _IsConsolidationConnection = value;
            }
        }

        public string Catalog
        {
            get
            {
                return _Catalog;
            }

            set
            {
                _Catalog = value;
            }
        }

        public eConnectionTypes ConnectionType
        {
            get
            {
                return _ConnectionType;
            }

            set
            {
                _ConnectionType = value;
            }
        }

        public string Password
        {
            get
            {
                return _Password;
            }

            set
            {
                _Password = value;
            }
        }

        public string Server
        {
            get
            {
                return _Server;
            }

            set
            {
                _Server = value;
            }
        }

        public string User
        {
            get
            {
                return _User;
            }

            set
            {
                _User = value;
            }
        }
    }
}

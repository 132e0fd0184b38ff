using Evdavia.NET.Types;
using Evdavia.NET.Interfaces;


namespace Evdavia.NET
{
    /// <summary>
    /// Summary description for Tenant.
    /// </summary>
    public class Tenant : EvdaviaObject, ITenant
    {
        bool _dbNative = false;
        string _tenantcode;

        ITenantDBConnection _tenantdbconn;

		#region public Instance methods
			
        public Tenant()
        {
        }

        /// <summary>
        /// True makes the tenant keep its own code; false keeps it in shared session state.
        /// </summary>
        public Tenant(bool dbNative)
        {
            _dbNative = dbNative;
            _tenantdbconn = null;
        }

        #region public properties

        /// <summary>
        /// Parent must be an IRepository when set, or the cast throws.
        /// </summary>
        public IApplication Application
        {
            get
            {
                if (Parent != null)
                {
                    return ((IRepository)Parent).Application;
                }
                else
                {
                    return null;
                }
            }
        }
        public IRepository Repository
        {
            get
            {
                if (Parent != null)
                {
                    return (IRepository)Parent;
                }
                else
                {
                    return null;
                }
            }
        }
        /// <summary>
        /// By default the code lives in shared session state, so all such tenants see and change
        /// one value.
        /// </summary>
        public string Code
        {
            get
            {
                if (!_dbNative)
                    return GlobalSessionState.TenantCode;
                else
                    return _tenantcode;
            }
            set
            {
                if (!_dbNative)
                    GlobalSessionState.TenantCode = value;
                else
                    _tenantcode = value;
            }
        }


        /// <summary>
        /// Returns the Database Information that is used to connect to the Database for a Tenant
        /// </summary>
        public ITenantDBConnection DBConnection
        {
            // Not set by any constructor, so it stays null until assigned.
            set
            {
                _tenantdbconn = value;
            }
            get
            {
                return _tenantdbconn;
            }
        }


        #endregion
        #endregion
    }
}

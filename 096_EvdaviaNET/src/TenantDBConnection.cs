/*
 * Holds one tenant's database connection settings as plain settable properties, with no checks or
 * behaviour of its own.
 */
using Evdavia.NET.Interfaces;
using Evdavia.NET.Types;

namespace Evdavia.NET
{
    public class TenantDBConnection: EvdaviaObject , ITenantDBConnection 
    { 
        public string DBCatalog { get; set; }
		public eConnectionTypes DBConnType { get; set; }
        /// <summary>
        /// Stored exactly as assigned, because nothing here encrypts or decrypts it.
        /// </summary>
        public string DBPasswordEncrypted { get; set; }
		public string DBServer { get; set; }
        public string DBUser { get; set; }
    } 
}

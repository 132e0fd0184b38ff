/*
 * Carries the settable details of one database connection: its connection type, server, catalog
 * and credentials, each held as a plain string.
 */
using Evdavia.NET.Types;

namespace Evdavia.NET.Integration.Interfaces
{
    public interface IDatabaseConnection
    {
        eConnectionTypes ConnectionType { get; set; }
        string Server { get; set; }
        string Catalog { get; set; }
        string UserName { get; set; }
        string Password { get; set; }
    }    
}

using System;

namespace Evdavia.NET.Integration.Interfaces
{
    /// <summary>
    /// The overloads add a default password, then a tenant code; each returns a success flag.
    /// </summary>
    public interface ISyncUsers
    {
        Boolean SyncUsers(string[] UserList, string[] AdminList);
        Boolean SyncUsers(string[] UserList, string[] AdminList, string PasswordDefault);
        Boolean SyncUsers(string[] UserList, string[] AdminList, string PasswordDefault, string TenantCode);
    }
}

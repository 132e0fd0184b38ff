using System;

namespace Evdavia.NET.Integration.Interfaces
{
    /// <summary>
    /// The second overload adds a tenant code to the default password; each returns a success flag.
    /// </summary>
    public interface ISyncUsers
    {
        Boolean SyncUsers(string[] UserList, string[] AdminList, string PasswordDefault);
        Boolean SyncUsers(string[] UserList, string[] AdminList, string PasswordDefault, string TenantCode);
    }
}

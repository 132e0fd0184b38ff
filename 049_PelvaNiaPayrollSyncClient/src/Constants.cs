/*
 * Authentication-failure text shared by error messages and result-XML checks.
 */
namespace PelvaNia.Payroll.SyncClient
{
    public static class Constants
    {
        public const string AUTHENTICATION_FAILURE = "Authentication failure";
    }
}

/*
 * Execute options; because None equals Normal, Client and DoNotReplace share the values of
 * AlternateCompany and AlternateCompanyChange.
 */
namespace Sage.Erp100.Launcher.Command
{
    public enum ExecuteFlags
    {
        Normal,
        AlternateCompany,
        AlternateCompanyChange,
        None = Normal,
        Client,
        DoNotReplace,
        ForceNewInstance
    }
}

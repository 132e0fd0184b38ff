/*
 * Produces C# source snippets by taking template strings from the project resources and swapping
 * placeholder tokens for caller-supplied values. Each static method returns one snippet on its own
 * and keeps no state between calls. Values are inserted as given, with no escaping.
 */
using System;
using Evdavia.NET.Integration.Code.Generator.Properties;

namespace Evdavia.NET.Integration.Code.Generator
{
    /// <summary>
    /// Every member is static, and the abstract modifier means the class itself is never
    /// instantiated.
    /// </summary>
    public abstract class CSharp
    {

        public static string SDKInstantiate()
        {
            return Resources.SDKInstantiate;
        }

        public static string SDKLanguage(string LocaleCode)
        {
            // A null LocaleCode removes the token, since String.Replace treats a null replacement
            // as empty.
            return Resources.SDKLanguage.Replace("@LANGUAGE@", LocaleCode);
        }

        public static string SDKSetConn(string Server, string Catalog, string User, string Password)
        {
            // The replacements run in sequence on the growing result, so a value that itself
            // contains a later token, such as a Server of "@USER@", is substituted again by the
            // next call.
            return Resources.SDKSetConn.Replace("@SERVER@", Server).Replace("@CATALOG@", Catalog).Replace("@USER@", User).Replace("@PASSWORD@", Password);
        }

        public static string SDKRowSecurity(string MaskField, string MaskCondition)
        {
            return Resources.SDKRowSecurity.Replace("@MASKFIELD@", MaskField).Replace("@MASKCONDITION@", MaskCondition);
        }

        public static string SDKLaunchModule(eEvdaviaModules Module)
        {
            string ModuleName;

            switch (Module)
            {
                case eEvdaviaModules.eReporManager:
                    ModuleName = "LaunchReportManager";
                    break;
                case eEvdaviaModules.eAdminTool:
                    ModuleName = "LaunchAdministratorTool";
                    break;
                case eEvdaviaModules.eOLAPManager:
                    ModuleName = "LaunchOLAPManager";
                    break;
                case eEvdaviaModules.eSecurityManager:
                    ModuleName = "LaunchSecurityManager";
                    break;
                case eEvdaviaModules.eLicenseManager:
                    ModuleName = "LaunchLicenseManager";
                    break;
                case eEvdaviaModules.eReportViewer:
                    ModuleName = "LaunchViewer";
                    break;
                case eEvdaviaModules.eReportOnlineCommunity:
                    ModuleName = "LaunchCommunity";
                    break;
                // Any value outside the seven listed members, including an arbitrary int cast to
                // the enum, inserts an empty launch name into the template.
                default:
                    ModuleName = "";
                    break;
            }

            return Resources.SDKLaunchModule.Replace("@LAUNCH@", ModuleName);
        }

        public static string SDKRunReport(long ReportID)
        {
            // The number is converted to its decimal text, so 42 replaces the token with 42.
            return Resources.SDKRunReport.Replace("@REPORTID@", Convert.ToString(ReportID));
        }

        public static string SDKRelease()
        {
            return Resources.SDKRelease;
        }

        public static string SDKSetTenant(string TenantCode)
        {
            // The template wraps the code in single quotes, which C# reads as a char literal, so
            // the quoted placeholder is replaced with a double-quoted string literal.
            return Resources.SDKSetTenant.Replace("'@TENANTCODE@'", "\"" + TenantCode + "\"").Replace("@TENANTCODE@", TenantCode);
        }

        public static string SDKSetSystemUser(string SystemUser)
        {
            // The quoted form must be replaced first; done the other way round, the bare token
            // inside the quotes would be filled and the single quotes left behind.
            return Resources.SDKSetSystemUser.Replace("'@SYSTEMUSER@'", "\"" + SystemUser + "\"").Replace("@SYSTEMUSER@", SystemUser);
        }
    }

    /// <summary>
    /// Values start at 1, so default(eEvdaviaModules) is 0 and takes the empty-name branch.
    /// </summary>
    public enum eEvdaviaModules : int
    {
        eReporManager = 1,
        eAdminTool,
        eOLAPManager,
        eSecurityManager,
        eLicenseManager,
        eReportViewer,
        eReportOnlineCommunity
    }

}

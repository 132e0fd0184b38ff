/*
 * Starts the product's modules, reports and report requests; each Launch method returns an int,
 * while LaunchModule is the general form, taking a module code and launch options. The launcher
 * also exposes the connection strings used for launches and tests the integrated database
 * connection. Through IEnforceRowMasks it can add row masks.
 */
namespace Evdavia.NET.Integration.Interfaces
{
    public interface ILauncher : IEnforceRowMasks
    {
        int LaunchReportManager();
        int LaunchAdministratorTool();
        int LaunchOLAPManager();
        int LaunchCommunity();
        int LaunchETLManager();
        int LaunchViewer();
        int LaunchLicenseManager();
        int LaunchDataDictionary();
        int LaunchSecurityManager();
        /// <summary>
        /// The overloads widen step by step: bypass the security admin password, then also allow
        /// adding users and changing passwords.
        /// </summary>
        int LaunchSecurityManager(bool BypassSecurityAdmiPassword);
        int LaunchSecurityManager(bool BypassSecurityAdmiPassword, bool AllowAddUsers, bool AllowChangePasswords);
        int LaunchTenantViewer();
        /// <summary>
        /// Report and request launches come in attended and unattended pairs, each keyed by a long
        /// id.
        /// </summary>
        int LaunchReport(long ReportID);
        int LaunchReportUnattended(long ReportID);
        int LaunchReportRequest(long RequestID);
        int LaunchReportRequestUnattended(long RequestID);
        void ResetTrial();

        /// <summary>
        /// Returns the unattended request command as an encrypted string instead of running it.
        /// </summary>
        string GetCommandEncrypted_LaunchReportRequestUnattended(long RequestID);

        string RepositoryConnectionString { get; }
        string IntegratedDatabaseConnectionString { get; }
        /// <summary>
        /// On false, ConnectErrorMessage says why the connection failed.
        /// </summary>
        bool TestIntegratedDatabaseConnect(ref string ConnectErrorMessage);
        ContinuationAction ValidateConnectDetails(string Server, string Catalog, string User, string Password);
        string LaunchCommand(string Modulecode);
        /// <summary>
        /// The last two parameters are optional and may be omitted; unlike the Launch methods, this
        /// one returns a long.
        /// </summary>
        long LaunchModule(string ModuleCode, bool WaitUntilComplete, bool EnforceLaunchAssertions, bool ElevateProcessToAdmin = false, string OverrideCoreEXE = "");
    }

    /// <summary>
    /// Row masks restrict the rows a launched module shows: FieldName must meet Condition.
    /// </summary>
    public interface IEnforceRowMasks
    {
        /// <summary>
        /// Each call adds one mask; the condition is passed as a string.
        /// </summary>
        void AddRowMask(string FieldName, string Condition);
    }
}

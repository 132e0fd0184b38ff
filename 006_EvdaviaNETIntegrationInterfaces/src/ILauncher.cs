namespace Evdavia.NET.Integration.Interfaces
{
    /// <summary>
    /// Each Launch method returns an int result from the launch.
    /// </summary>
    public interface ILauncher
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
        int LaunchTenantViewer();
        int LaunchReport(long ReportID);
        /// <summary>
        /// The Unattended forms run a report or request without user interaction.
        /// </summary>
        int LaunchReportUnattended(long ReportID);
        int LaunchReportRequest(long RequestID);
        int LaunchReportRequestUnattended(long RequestID);
        void AddRowMask(string FieldName, string Condition);
        void EnsureMetaDataExists();
        void ResetTrial();

        /// <summary>
        /// Returns the command for an unattended request launch in encrypted form.
        /// </summary>
        string GetCommandEncrypted_LaunchReportRequestUnattended(long RequestID);
    }
}

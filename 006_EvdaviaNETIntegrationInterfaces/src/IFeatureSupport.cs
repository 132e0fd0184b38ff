/*
 * Feature switches exposed by the integration: read-only flags for optional modules and
 * behaviours, trial periods, security modes and a few paths and addresses.
 */
using System;

namespace Evdavia.NET.Integration.Interfaces
{
    public interface IFeatureSupport
    {
        /// <summary>
        /// The only settable member of this contract.
        /// </summary>
        string RepositoryConnectionString { get; set; }

        bool Tenanting { get; }
        bool ETL { get; }
        bool OLAP { get; }
        bool DirectQuery { get; }
        bool RequestServer { get; }
        bool SchedulerTool { get; }
        bool ExcelGenerator { get; }
        bool Community { get; }
        string CommunityPagesURL { get; }
        string CommunityServer { get; }
        bool ReportProtection { get; }
        bool SecurityManager { get; }
        bool ConnectionCaching { get; }
        bool ReportViewer { get; }
        bool DeskTopViewer { get; }
        bool ChangeRepositoryLocation { get; }
        /// <summary>
        /// A method among the flags, sitting beside ChangeRepositoryLocation, the flag for the same
        /// feature.
        /// </summary>
        void ChangeRepository();
        bool ImportingReports { get; }
        bool ExportingReports { get; }
        bool SchedulingReports { get; }
        /// <summary>
        /// Lists the integrated database entities keyed by name, together with whether they are
        /// required.
        /// </summary>
        IRequireEntites RequireIntegratedEntities { get; }
        bool UsesIntegratedDatabaseConnection { get; }
        /// <summary>
        /// Returns the connection as Object, so callers must cast it;
        /// UsesIntegratedDatabaseConnection above reports whether one is in use.
        /// </summary>
        Object IntegratedDatabaseConnection();
        bool TenantCodeTiedToDatabaseCatalog { get; }
        bool TenantCodeTiedToCatalogPath { get; }
        bool ManuallyAddUsers { get; }
        bool ShowHideReportsWhenInConsolidatedMode { get; }
        bool ShowProgressScreenOnReportStartUp { get; }
        bool ConnectionIsolationLevels { get; }
        /// <summary>
        /// Each Trialing flag pairs with a TrialDays count below for the same feature: import,
        /// export and scheduling.
        /// </summary>
        bool TrialingOfImport { get; }
        bool TrialingOfExport { get; }
        bool TrialingOfScheduling { get; }

        /// <summary>
        /// Trial lengths are given as long day counts.
        /// </summary>
        long TrialDaysForImport { get; }
        long TrialDaysForExport { get; }
        long TrialDaysForScheduling { get; }

        /// <summary>
        /// Folder path that bulk import uses instead of its default.
        /// </summary>
        string CustomFolderToUseForBulkImport { get; }

        bool UseUserLevelSecurityMode { get; }
        bool UseReportMaintenanceLevels { get; }

        bool MakePostRunEventOptionalOnReports { get; }
    }
}

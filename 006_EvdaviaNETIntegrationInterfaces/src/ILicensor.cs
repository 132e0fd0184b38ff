/*
 * Licensing answers for the integration: licence counts per module and yes or no flags for
 * single-licence modules. It also gives the partner and company identity, ERP table names and text
 * aliases for the licensing screens. These are read against settable repository and integrated
 * database connection strings.
 */
namespace Evdavia.NET.Integration.Interfaces
{
    public interface ILicensor
    {
        string RepositoryConnectionString {get;set;}
        string IntegratedDBConnectionString { get; set; }
        long ReportManagerLicenses {get;}
        bool AdministratorToolLicensed { get; }
        bool OLAPManagerLicensed { get; }
        bool ETLManagerLicensed { get; }
        long ViewerLicenses {get;}
        bool RequestServerLicensed { get; }
        string IntegrationKey { get; }
        string IntegrationPartner { get; }
        bool UsesEvdaviaLicensing { get; }
        string RegisteredCompanyName { get; }
        long TrialMechanismDays { get; }
        long GeneratorLicenses { get; }
        bool GeneratorLicensedForWorkstation { get; }
        /// <summary>
        /// When true, licensing is kept in the ERP database, in the tables named by the next two
        /// members.
        /// </summary>
        bool UseERPDatabaseToCentrliseLicensing { get; }
        string LicenseTableNameInERPDatabase { get; }
        string CompanyTableNameInERPDatabase { get; }

        string EvdaviaLicensingProcessAlias { get; }
        string EvdaviaLicensingVerbPresentTenseAlias { get; }
        string EvdaviaLicensingVerbPastTenseAlias { get; }
        string EvdaviaLicensingCompanyNameAlias { get; }

        /// <summary>
        /// The only method here; it returns the system users as an array.
        /// </summary>
        string[] SystemUserList();
        bool FreeLicenseMode { get; }
        bool AutomaticallyMigrateWorkstationLicenses { get; }        
    }
}

/*
 * Top-level SDK surface. It holds settable tenant, repository, language, user level and connection
 * details. It exposes the launcher, the integrator specifics, event control, debug settings and
 * splash screen. Its methods load the licence integration library and read licence counts.
 */
using System;
using System.Collections.Generic;

namespace Evdavia.NET.Integration.Interfaces
{
    public interface ISDKIntegrator
    {
        string TenantCode { get; set; }
        string RepositoryCode { get; set; }
        string LanguageCode { get; set; }

        long UserLevel { get; set; }

        string ReportMaintenanceLevel { get; set; }

        ILauncher Launcher { get; }
        void LoadLicenseIntegrationLibrary();
        /// <summary>
        /// Three load overloads: no arguments, an assembly plus the integration class to use, or a
        /// folder path.
        /// </summary>
        void LoadLicenseIntegrationLibrary(string AssemblyName, string IntegrationClassName);
        IModule Modules { get; set; }
        IIntegrator Specifics { get; }
        void Validate();
        IDatabaseConnection DatabaseConnectionDetails { get; set; }
        ISystemUser SystemUser { get; set; }
        /// <summary>
        /// Get-only here, unlike IIntegrator.SessionVariables, which has a setter; callers change
        /// the entries of the returned dictionary instead.
        /// </summary>
        Dictionary<string, ISessionVariable> SessionVariables { get; }
        string MachineKey { get; }

        /// <summary>
        /// The folder of the core exe; the one-argument load names the folder the library is
        /// loaded from.
        /// </summary>
        string CorePath { get; }
        void LoadLicenseIntegrationLibrary(string LoadPath);
        /// <summary>
        /// These licence queries return int and bool, while ILicensor gives the same counts as
        /// long.
        /// </summary>
        int ReportManagerLicenses();
        int GeneratorLicenses();
        int TrialMechanismDays();
        bool AdministratorToolLicense();
        bool OLAPLicense();
        bool ETLLicensed();
        int ViewerLicenses();
        IEventControl EventControl { get; }
        bool MetaDataExists { get; }
        bool IsSecurityOn { get; }
        IDebugSettings DebugSettings { get; }
        ISplashScreen SplashScreen { get; }
    }
}

using System;
using System.Collections.Generic;

namespace Evdavia.NET.Integration.Interfaces
{
    public interface ISDKIntegrator
    {
        /// <summary>
        /// Tenant, repository and language codes are set by the host before launching.
        /// </summary>
        string TenantCode { get; set; }
        string RepositoryCode { get; set; }
        string LanguageCode { get; set; }

        long UserLevel { get; set; }

        string ReportMaintenanceLevel { get; set; }

        ILauncher Launcher { get; }
        /// <summary>
        /// The parameterless form loads a default library; the second names the assembly and class
        /// to load.
        /// </summary>
        void LoadLicenseIntegrationLibrary();
        void LoadLicenseIntegrationLibrary(string AssemblyName, string IntegrationClassName);
        IModule Modules { get; set; }
        IIntegrator Specifics { get; }
        void Validate();
        void Validate2();
        IDatabaseConnection DatabaseConnectionDetails { get; set; }
        ISystemUser SystemUser { get; set; }
        long TrialDaysRemaining();
        Dictionary<string, ISessionVariable> SessionVariables { get; }
        string MachineKey { get; }
        /// <summary>
        /// The flag decides whether the variable is also listed among the system variables.
        /// </summary>
        void AddSessionVariable(string Name, string Value, bool IncludeInSystemVariables);

        bool UseResourceOverriders { get; }
        /// <summary>
        /// Typed as Object here, while IWhiteLabelling exposes these as ResourceOverrideCollection.
        /// </summary>
        Object ErrorMessagesResourceOverriders { get; }
        Object LabelResourceOverriders { get; }
        Object PromptResourceOverriders { get; }
    }
}

/*
 * Defines an abstract integration layer: a subclass of Base reports its database system type and
 * hands out five provider objects, for licensing, repository, white labelling, feature support and
 * application events. The nested abstract classes give each provider default answers, so a
 * subclass only overrides what differs. Base and each nested class derive from MarshalByRefObject,
 * so a caller reaching one across an application domain boundary gets a proxy, and calls run on
 * the original object rather than on a copy. The only mutable state on Base is the culture code
 * and the session-variable dictionary. Nothing here ties the providers to each other.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using Evdavia.NET.Integration.Interfaces;
using Evdavia.NET.Integration.Properties;
using Evdavia.NET.Types;

namespace Evdavia.NET.Integration
{
	[Serializable]
	public abstract class Base : MarshalByRefObject, IIntegrator
	{
		/// <summary>
		/// Holds whatever the CultureCode setter last received and stays null until it is set.
		/// </summary>
		private string _CultureCode;
		/// <summary>
		/// Starts null because nothing here creates the dictionary, so SessionVariables returns
		/// null until a caller assigns one.
		/// </summary>
		private Dictionary<string, ISessionVariable> mclnSeesionVariables;

		/// <summary>
		/// The same eConnectionTypes enum is the type of the DataBaseType argument passed to the
		/// BeforeQueryExecute and BeforeDatabaseConnect hooks further down.
		/// </summary>
		public abstract eConnectionTypes DatabaseSystemType
		{
			get;
		}

		/// <summary>
		/// A subclass can satisfy this getter by returning an instance derived from
		/// MyIntegratedLicensing, which already implements ILicensor with defaults; the other
		/// provider getters pair with the nested classes below in the same way.
		/// </summary>
		public abstract ILicensor Licensing
		{
			get;
		}

		public abstract IRepository Repository
		{
			get;
		}

		public abstract IWhiteLabelling WhiteLabelling
		{
			get;
		}

		public abstract IFeatureSupport FeautrueSupport
		{
			get;
		}

		public abstract IEvdaviaEvents AppEvents
		{
			get;
		}

		/// <summary>
		/// Write-only and virtual, so an override that does not call the base setter leaves
		/// _CultureCode unchanged.
		/// </summary>
		public virtual string CultureCode
		{
			set
			{
				this._CultureCode = value;
			}
		}

		/// <summary>
		/// The getter and setter pass the reference straight through, so everyone holding it shares
		/// and changes the same dictionary instance rather than a copy.
		/// </summary>
		public Dictionary<string, ISessionVariable> SessionVariables
		{
			get
			{
				return this.mclnSeesionVariables;
			}
			set
			{
				this.mclnSeesionVariables = value;
			}
		}

		/// <summary>
		/// Default ILicensor in which every optional module reports unlicensed and the viewer and
		/// generator counts are zero. A subclass must supply only AdministratorToolLicensed,
		/// ReportManagerLicenses, RegisteredCompanyName, IntegrationKey and IntegrationPartner.
		/// </summary>
		[Serializable]
		public abstract class MyIntegratedLicensing : MarshalByRefObject, ILicensor
		{
			public abstract bool AdministratorToolLicensed
			{
				get;
			}

			public virtual bool ETLManagerLicensed
			{
				get
				{
					return false;
				}
			}

			public virtual bool OLAPManagerLicensed
			{
				get
				{
					return false;
				}
			}

			public virtual bool RequestServerLicensed
			{
				get
				{
					return false;
				}
			}

			public abstract long ReportManagerLicenses
			{
				get;
			}

			public virtual long ViewerLicenses
			{
				get
				{
					return (long)0;
				}
			}

			public virtual long GeneratorLicenses
			{
				get
				{
					return (long)0;
				}
			}

			/// <summary>
			/// Derived rather than stored: 3 report manager licences give true, while 0 or a
			/// negative count gives false. An override of ReportManagerLicenses therefore changes
			/// this result too, unless this property is also overridden.
			/// </summary>
			public virtual bool GeneratorLicensedForWorkstation
			{
				get
				{
					return this.ReportManagerLicenses > (long)0;
				}
			}

			public virtual bool UsesEvdaviaLicensing
			{
				get
				{
					return false;
				}
			}

			public virtual long TrialMechanismDays
			{
				get
				{
					return (long)0;
				}
			}

			public abstract string RegisteredCompanyName
			{
				get;
			}

			public virtual string CompanyTableNameInERPDatabase
			{
				get
				{
					return "bicore_integration_company";
				}
			}

			public virtual string LicenseTableNameInERPDatabase
			{
				get
				{
					return "bicore_integration_control";
				}
			}

			/// <summary>
			/// Off by default. A subclass that turns it on can also override the two table-name
			/// properties above to match its own schema.
			/// </summary>
			public virtual bool UseERPDatabaseToCentrliseLicensing
			{
				get
				{
					return false;
				}
			}

			/// <summary>
			/// These four aliases let a subclass substitute its own words for the process name, its
			/// past and present verb forms and the company-name label.
			/// </summary>
			public virtual string EvdaviaLicensingProcessAlias
			{
				get
				{
					return "Serialisation";
				}
			}

			public virtual string EvdaviaLicensingVerbPastTenseAlias
			{
				get
				{
					return "serialised";
				}
			}

			public virtual string EvdaviaLicensingVerbPresentTenseAlias
			{
				get
				{
					return "serialise";
				}
			}

			public virtual string EvdaviaLicensingCompanyNameAlias
			{
				get
				{
					return "Name";
				}
			}

			public abstract string IntegrationKey
			{
				get;
			}

			public abstract string IntegrationPartner
			{
				get;
			}

			/// <summary>
			/// Virtual auto-properties whose base accessors keep the value in a compiler-made
			/// backing field; each reads null until something sets it.
			/// </summary>
			public virtual string IntegratedDBConnectionString
			{
				get;
				set;
			}

			public virtual string RepositoryConnectionString
			{
				get;
				set;
			}

			/// <summary>
			/// Returns null rather than an empty array, so code consuming the default must check
			/// for null before iterating.
			/// </summary>
			public virtual string[] SystemUserList()
			{
				return null;
			}

			public virtual bool FreeLicenseMode
			{
				get
				{
					return false;
				}
			}

			public virtual bool AutomaticallyMigrateWorkstationLicenses
			{
				get
				{
					return false;
				}
			}
		}

		/// <summary>
		/// Supplies fixed file names for the two cab archives; only Path has to come from a
		/// subclass.
		/// </summary>
		[Serializable]
		public abstract class MyRepository : MarshalByRefObject, IRepository
		{
			public virtual string MetaDataCAB
			{
				get
				{
					return "MetaData.cab";
				}
			}

			public virtual string TemplatesCAB
			{
				get
				{
					return "Templates.cab";
				}
			}

			public abstract string Path
			{
				get;
			}
		}

		/// <summary>
		/// Default branding: names, aliases, menu captions and help texts are fixed strings, and
		/// every icon property returns null. A subclass must supply the splash-screen image and the
		/// integrated product name and version.
		/// </summary>
		[Serializable]
		public abstract class MyWhiteLabelling : MarshalByRefObject, IWhiteLabelling
		{
			public virtual string ProductName
			{
				get
				{
					return "Evdavia";
				}
			}

			public virtual string AdministratorAlias
			{
				get
				{
					return "Administrator Tool";
				}
			}

			public abstract Image SplashScreenImage
			{
				get;
			}

			public virtual Color SplashScreenStatusForeColor
			{
				get
				{
					return Color.Black;
				}
			}

			public virtual Image AdminToolIcon
			{
				get
				{
					return null;
				}
			}

			public virtual Image AppIcon
			{
				get
				{
					return null;
				}
			}

			public virtual string CommunityAlias
			{
				get
				{
					return "Community";
				}
			}

			public virtual string ETLManagerAlias
			{
				get
				{
					return "ETL Manager";
				}
			}

			public virtual Image ETLManagerIcon
			{
				get
				{
					return null;
				}
			}

			public virtual Image OLAPIcon
			{
				get
				{
					return null;
				}
			}

			public virtual string OLAPManagerAlias
			{
				get
				{
					return "OLAP Manager";
				}
			}

			public virtual string ReportManagerAlias
			{
				get
				{
					return "Report Manager";
				}
			}

			public virtual Image ReportManagerIcon
			{
				get
				{
					return null;
				}
			}

			public virtual string ViewerAlias
			{
				get
				{
					return "Report Viewer";
				}
			}

			public abstract string IntegratedProductName
			{
				get;
			}

			public abstract string IntegratedProductVersion
			{
				get;
			}

			public virtual Image ViewerIcon
			{
				get
				{
					return null;
				}
			}

			public virtual string AcademyURL
			{
				get
				{
					return "www.academy.example";
				}
			}

			/// <summary>
			/// Returns an empty string rather than null, as DataDictionaryLink also does, so
			/// callers get a non-null value that holds no link.
			/// </summary>
			public virtual string DownloadCommunityURL
			{
				get
				{
					return "";
				}
			}

			public virtual string KnowledgbaseURL
			{
				get
				{
					return "www.vendor.example";
				}
			}

			public virtual string HelpPageURL
			{
				get
				{
					return "www.vendor-help.example";
				}
			}

			public virtual string OnlineForrumURL
			{
				get
				{
					return "www.vendor-forum.example";
				}
			}

			public virtual string WebSiteHomeURL
			{
				get
				{
					return "www.vendor.example";
				}
			}

			/// <summary>
			/// The menu captions from here to WebSiteHomeMenu, and DownloadCommunityIcon, are not
			/// virtual. A subclass cannot override them, and hiding them with new does not change
			/// calls made through a MyWhiteLabelling reference, or through IWhiteLabelling unless
			/// the subclass re-implements the interface.
			/// </summary>
			public string AcademyMenu
			{
				get
				{
					return "Online Academy";
				}
			}

			public Image DownloadCommunityIcon
			{
				get
				{
					return null;
				}
			}

			public string DownloadCommunityMenu
			{
				get
				{
					return "Online Community";
				}
			}

			public string KnowledgbaseMenu
			{
				get
				{
					return "Knowledgebase";
				}
			}

			public string HelpPageMenu
			{
				get
				{
					return "Help";
				}
			}

			public string OnlineForrumMenu
			{
				get
				{
					return "Online Forum";
				}
			}

			public string WebSiteHomeMenu
			{
				get
				{
					return "Website";
				}
			}

			/// <summary>
			/// Empty by default, so leaving HelpAboutEnabled true without overriding this method
			/// gets no about behaviour from the base class.
			/// </summary>
			public virtual void ShowHelpAbout()
			{
			}

			public virtual Image LicenseManagerIcon
			{
				get
				{
					return null;
				}
			}

			public virtual bool IncludePoweredByEvdavia
			{
				get
				{
					return true;
				}
			}

			public virtual string PoweredByEvdaviaWebPage
			{
				get
				{
					return "www.vendor.example";
				}
			}

			public virtual string DataDictionaryLink
			{
				get
				{
					return "";
				}
			}

			public virtual string GeneratorAlias
			{
				get
				{
					return "Excel Genie";
				}
			}

			public virtual bool HelpAboutEnabled
			{
				get
				{
					return true;
				}
			}

			public virtual bool SplashScreenEnabled
			{
				get
				{
					return true;
				}
			}

			public virtual string SecurityManagerAlias
			{
				get
				{
					return "Security Manager";
				}
			}

			public virtual Image SecurityManagerIcon
			{
				get
				{
					return null;
				}
			}

			public virtual string HelpAboutSolutionAlias
			{
				get
				{
					return "About Solution";
				}
			}

			public virtual string TelephonicRegistrationGetDongleFrom
			{
				get
				{
					return "your Reseller";
				}
			}

			public virtual string TelephonicRegistrationStep1Label
			{
				get
				{
					return "Step 1. Obtain the latest version of PLDONGLE.DLL from your Evdavia VAR";
				}
			}

			public virtual string TelephonicRegistrationStep2Label
			{
				get
				{
					return "Step 2. Call your Evdavia VAR and request Telephonic Serialisation";
				}
			}

			public virtual string TelephonicRegistrationStep2RedLabel
			{
				get
				{
					return "Have your serialisation details handy as you will need to supply these";
				}
			}

			public virtual string TelephonicRegistrationStep3Label
			{
				get
				{
					return "Step 3. When prompted, please supply the following information";
				}
			}

			public virtual string TelephonicRegistrationStep4Label
			{
				get
				{
					return "Step 4. Enter in the information supplied to you below";
				}
			}

			public virtual string TelephonicRegistrationStep5Label
			{
				get
				{
					return "Step 5. Complete the process by by pressing OK";
				}
			}

			/// <summary>
			/// The three override collections default to null while UseResourceOverriders defaults
			/// to false. A subclass that turns the flag on still gets null collections unless it
			/// overrides these properties as well.
			/// </summary>
			public virtual ResourceOverrideCollection ErrorMessagesResourceOverriders
			{
				get
				{
					return null;
				}
			}

			public virtual ResourceOverrideCollection LabelResourceOverriders
			{
				get
				{
					return null;
				}
			}

			public virtual ResourceOverrideCollection PromptResourceOverriders
			{
				get
				{
					return null;
				}
			}

			public virtual bool UseResourceOverriders
			{
				get
				{
					return false;
				}
			}

			public virtual string PostRunEventOptionalOnReportsAlias
			{
				get
				{
					return "Run Custom Actions";
				}
			}
		}

		/// <summary>
		/// Default feature switches: a mix of on and off flags, zero trial days, and empty or null
		/// values for the integration hooks. No member is abstract, yet the class itself is
		/// abstract, so it still has to be subclassed before use.
		/// </summary>
		[Serializable]
		public abstract class MyFeatureSupport : MarshalByRefObject, IFeatureSupport
		{
			/// <summary>
			/// A plain non-virtual auto-property, unlike the virtual connection strings on
			/// MyIntegratedLicensing, so a subclass cannot override it.
			/// </summary>
			public string RepositoryConnectionString
			{
				get;
				set;
			}

			public virtual bool Community
			{
				get
				{
					return true;
				}
			}

			public virtual bool DirectQuery
			{
				get
				{
					return true;
				}
			}

			public virtual bool ETL
			{
				get
				{
					return false;
				}
			}

			public virtual bool ExcelGenerator
			{
				get
				{
					return true;
				}
			}

			public virtual bool OLAP
			{
				get
				{
					return false;
				}
			}

			public virtual bool SecurityManager
			{
				get
				{
					return true;
				}
			}

			public virtual bool RequestServer
			{
				get
				{
					return true;
				}
			}

			public virtual bool SchedulerTool
			{
				get
				{
					return false;
				}
			}

			public virtual bool Tenanting
			{
				get
				{
					return true;
				}
			}

			/// <summary>
			/// Both tenant-code ties default to false, while Tenanting defaults to true.
			/// </summary>
			public virtual bool TenantCodeTiedToDatabaseCatalog
			{
				get
				{
					return false;
				}
			}

			public virtual bool TenantCodeTiedToCatalogPath
			{
				get
				{
					return false;
				}
			}

			public virtual bool ReportProtection
			{
				get
				{
					return true;
				}
			}

			public virtual string CommunityPagesURL
			{
				get
				{
					return "http://www.community.example/BIBackOfficeService";
				}
			}

			public virtual string CommunityServer
			{
				get
				{
					return "www.community.example";
				}
			}

			public virtual bool ConnectionCaching
			{
				get
				{
					return true;
				}
			}

			public virtual bool DeskTopViewer
			{
				get
				{
					return false;
				}
			}

			public virtual bool ReportViewer
			{
				get
				{
					return false;
				}
			}

			/// <summary>
			/// Does nothing by default, in line with ChangeRepositoryLocation returning false.
			/// </summary>
			public virtual void ChangeRepository()
			{
			}

			public virtual bool ChangeRepositoryLocation
			{
				get
				{
					return false;
				}
			}

			public virtual IRequireEntites RequireIntegratedEntities
			{
				get
				{
					return null;
				}
			}

			public virtual bool ExportingReports
			{
				get
				{
					return true;
				}
			}

			public virtual bool ImportingReports
			{
				get
				{
					return true;
				}
			}

			public virtual bool SchedulingReports
			{
				get
				{
					return true;
				}
			}

			/// <summary>
			/// The flag defaults to false and IntegratedDatabaseConnection returns null. A subclass
			/// that turns the flag on without overriding the method hands callers a null
			/// connection.
			/// </summary>
			public virtual bool UsesIntegratedDatabaseConnection
			{
				get
				{
					return false;
				}
			}

			public virtual object IntegratedDatabaseConnection()
			{
				return null;
			}

			public virtual bool ManuallyAddUsers
			{
				get
				{
					return false;
				}
			}

			public virtual bool ShowHideReportsWhenInConsolidatedMode
			{
				get
				{
					return false;
				}
			}

			public virtual bool ShowProgressScreenOnReportStartUp
			{
				get
				{
					return false;
				}
			}

			public virtual bool ConnectionIsolationLevels
			{
				get
				{
					return false;
				}
			}

			/// <summary>
			/// Trial settings come as a day count and a flag for each of export, import and
			/// scheduling. All of them default to zero days and trialling off.
			/// </summary>
			public virtual long TrialDaysForExport
			{
				get
				{
					return (long)0;
				}
			}

			public virtual long TrialDaysForImport
			{
				get
				{
					return (long)0;
				}
			}

			public virtual long TrialDaysForScheduling
			{
				get
				{
					return (long)0;
				}
			}

			public virtual bool TrialingOfExport
			{
				get
				{
					return false;
				}
			}

			public virtual bool TrialingOfImport
			{
				get
				{
					return false;
				}
			}

			public virtual bool TrialingOfScheduling
			{
				get
				{
					return false;
				}
			}

			public virtual string CustomFolderToUseForBulkImport
			{
				get
				{
					return "";
				}
			}

			public virtual bool UseUserLevelSecurityMode
			{
				get
				{
					return false;
				}
			}

			public virtual bool UseReportMaintenanceLevels
			{
				get
				{
					return false;
				}
			}

			public virtual bool MakePostRunEventOptionalOnReports
			{
				get
				{
					return false;
				}
			}
		}

		/// <summary>
		/// Default event hooks: both disable flags return true, and every hook that returns a value
		/// gives back the SystemDefault member of its enum without acting. Overriding a single hook
		/// therefore changes only that event.
		/// </summary>
		[Serializable]
		public abstract class MyApplicationEvents : MarshalByRefObject, IEvdaviaEvents
		{
			public virtual bool ErrorEventsDisabled
			{
				get
				{
					return true;
				}
			}

			public virtual bool EventsDisabled
			{
				get
				{
					return true;
				}
			}

			/// <summary>
			/// The two error hooks return ErrorHandlerContinuation, a different enum from the
			/// ContinuationAction that the other hooks return.
			/// </summary>
			public virtual ErrorHandlerContinuation ApplicationError(long Number, string Source, string Description, long ParentHWND, bool Unattended)
			{
				return ErrorHandlerContinuation.SystemDefault;
			}

			public virtual ErrorHandlerContinuation ReportExecutionError(long Number, string Source, string Description, string SQLState, long NativeError, long ParentHWND, bool Unattended)
			{
				return ErrorHandlerContinuation.SystemDefault;
			}

			public virtual ContinuationAction AfterInitialise(bool Unattended)
			{
				return ContinuationAction.SystemDefault;
			}

			public virtual ContinuationAction AfterShutDown(eCoreRunMode Mode, bool Unattended)
			{
				return ContinuationAction.SystemDefault;
			}

			public virtual ContinuationAction AfterStartup(eCoreRunMode Mode, bool Unattended)
			{
				return ContinuationAction.SystemDefault;
			}

			public virtual ContinuationAction BeforeInitialise(bool Unattended)
			{
				return ContinuationAction.SystemDefault;
			}

			public virtual ContinuationAction BeforeShutDown(eCoreRunMode Mode, bool Unattended)
			{
				return ContinuationAction.SystemDefault;
			}

			public virtual ContinuationAction BeforeStartup(eCoreRunMode Mode, bool Unattended)
			{
				return ContinuationAction.SystemDefault;
			}

			/// <summary>
			/// SQL is passed by ref so an override can replace the statement text; the base leaves
			/// it unchanged. ReportSQLParsingEnabled and ContainerSQLParsingEnabled both default to
			/// false alongside these hooks.
			/// </summary>
			public virtual ContinuationAction ParseReportSQL(ref string SQL, bool Unattended)
			{
				return ContinuationAction.SystemDefault;
			}

			public virtual ContinuationAction ParseContainerSQL(ref string SQL, bool Unattended)
			{
				return ContinuationAction.SystemDefault;
			}

			public virtual bool ReportSQLParsingEnabled
			{
				get
				{
					return false;
				}
			}

			public virtual bool ContainerSQLParsingEnabled
			{
				get
				{
					return false;
				}
			}

			public virtual ContinuationAction BeforeQueryExecute(eConnectionTypes DataBaseType, string ConnectionString, bool Unattended)
			{
				return ContinuationAction.SystemDefault;
			}

			public virtual ContinuationAction BeforeDatabaseConnect(eConnectionTypes DataBaseType, string ConnectionString, bool Unattended)
			{
				return ContinuationAction.SystemDefault;
			}

			/// <summary>
			/// Launch hooks come in Before and After pairs for each tool, and each takes the
			/// unattended flag plus both connection strings.
			/// </summary>
			public virtual ContinuationAction AfterAdministratorToolLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString)
			{
				return ContinuationAction.SystemDefault;
			}

			public virtual ContinuationAction AfterETLManagerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString)
			{
				return ContinuationAction.SystemDefault;
			}

			public virtual ContinuationAction AfterLicenseManagerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString)
			{
				return ContinuationAction.SystemDefault;
			}

			public virtual ContinuationAction AfterOLAPManagerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString)
			{
				return ContinuationAction.SystemDefault;
			}

			public virtual ContinuationAction AfterReportManagerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString)
			{
				return ContinuationAction.SystemDefault;
			}

			public virtual ContinuationAction AfterReportViewerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString)
			{
				return ContinuationAction.SystemDefault;
			}

			public virtual ContinuationAction AfterSecurityManagerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString)
			{
				return ContinuationAction.SystemDefault;
			}

			public virtual ContinuationAction BeforeAdministratorToolLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString)
			{
				return ContinuationAction.SystemDefault;
			}

			public virtual ContinuationAction BeforeETLManagerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString)
			{
				return ContinuationAction.SystemDefault;
			}

			public virtual ContinuationAction BeforeLicenseManagerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString)
			{
				return ContinuationAction.SystemDefault;
			}

			public virtual ContinuationAction BeforeOLAPManagerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString)
			{
				return ContinuationAction.SystemDefault;
			}

			public virtual ContinuationAction BeforeReportManagerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString)
			{
				return ContinuationAction.SystemDefault;
			}

			public virtual ContinuationAction BeforeReportViewerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString)
			{
				return ContinuationAction.SystemDefault;
			}

			public virtual ContinuationAction BeforeSecurityManagerLaunch(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString)
			{
				return ContinuationAction.SystemDefault;
			}

			public virtual ContinuationAction ValidateConnectDetails(string Server, string Catalog, string User, string Password)
			{
				return ContinuationAction.SystemDefault;
			}

			/// <summary>
			/// The only hook without a return value; the default ignores the process id it
			/// receives.
			/// </summary>
			public virtual void AdministratorToolLaunched(int ProcessId)
			{
			}

			/// <summary>
			/// ExcelWorkbook is typed as object, so an override must cast it to the workbook type
			/// it expects; the default ignores it.
			/// </summary>
			public virtual ContinuationAction PostReportRun(bool Unattended, string RepositoryConnectionString, string IntegratedDBConnectionString, object ExcelWorkbook)
			{
				return ContinuationAction.SystemDefault;
			}
		}
	}
}

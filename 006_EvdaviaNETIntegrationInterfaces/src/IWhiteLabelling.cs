using System.Drawing;

namespace Evdavia.NET.Integration.Interfaces
{
    /// <summary>
    /// Branding text, icons and links that replace the product's own in the user interface.
    /// </summary>
    public interface IWhiteLabelling
    {
        string ProductName { get; }
        string IntegratedProductName { get; }
        string IntegratedProductVersion { get; }
        string ReportManagerAlias { get; }
        string AdministratorAlias { get; }
        string OLAPManagerAlias { get; }
        string ViewerAlias { get; }
        string ETLManagerAlias { get; }
        string CommunityAlias { get; }
        string GeneratorAlias { get; }
        string SecurityManagerAlias { get; }
        Image AppIcon { get; }
        Image ReportManagerIcon { get; }
        Image AdminToolIcon { get; }
        Image OLAPIcon { get; }
        Image ViewerIcon { get; }
        Image ETLManagerIcon { get; }
        Image LicenseManagerIcon { get; }
        Image SecurityManagerIcon { get; }
        Image DownloadCommunityIcon { get; }
        string WebSiteHomeURL { get; }
        string KnowledgbaseURL { get; }
        string HelpPageURL { get; }
        string AcademyURL { get; }
        string OnlineForrumURL { get; }
        string DownloadCommunityURL { get; }
        string WebSiteHomeMenu { get; }
        string KnowledgbaseMenu { get; }
        string HelpPageMenu { get; }
        string AcademyMenu { get; }
        string OnlineForrumMenu { get; }
        string DownloadCommunityMenu { get; }
        /// <summary>
        /// When true, the UI shows a Powered by notice linked to PoweredByEvdaviaWebPage.
        /// </summary>
        bool IncludePoweredByEvdavia { get; }
        string PoweredByEvdaviaWebPage { get; }
        string DataDictionaryLink { get; }

        /// <summary>
        /// When HelpAboutEnabled is true, ShowHelpAbout is used in place of the built-in dialog.
        /// </summary>
        bool HelpAboutEnabled { get; }
        void ShowHelpAbout();

        /// <summary>
        /// SplashScreenStatusForeColor colours the status text shown over SplashScreenImage.
        /// </summary>
        bool SplashScreenEnabled { get; }
        Image SplashScreenImage { get; }
        Color SplashScreenStatusForeColor { get; }

        string HelpAboutSolutionAlias { get; }

        /// <summary>
        /// Labels for each step of telephonic registration.
        /// </summary>
        string TelephonicRegistrationGetDongleFrom { get; }
        string TelephonicRegistrationStep1Label { get; }
        string TelephonicRegistrationStep2Label { get; }
        string TelephonicRegistrationStep2RedLabel { get; }
        string TelephonicRegistrationStep3Label { get; }
        string TelephonicRegistrationStep4Label { get; }
        string TelephonicRegistrationStep5Label { get; }
        string PostRunEventOptionalOnReportsAlias { get; }

        /// <summary>
        /// Indicates whether the application uses the collections of resource overriders
        /// below, which replace strings used in the application with localised ones.
        /// 
        /// Each collection is a KeyedCollection indexed by the resource key and holds
        /// the localised string as the value to read out.
        /// </summary>
        bool UseResourceOverriders { get; }
        /// <summary>
        /// A lookup by key on these collections throws KeyNotFoundException when the key is absent,
        /// so check Contains first.
        /// </summary>
        ResourceOverrideCollection ErrorMessagesResourceOverriders { get; }
        ResourceOverrideCollection LabelResourceOverriders { get; }
        ResourceOverrideCollection PromptResourceOverriders { get; }
    }
}

// Stands in for a partner's integrator DLL, the library LOAD.INI names for the SDK to load. It
// keeps every default of the integration base: it grants no licence, gives no integration key and
// no trial days. The repository folder is the folder this DLL sits in (evdavia.svd beside it).
using System;
using System.Drawing;
using Evdavia.NET.Integration;
using Evdavia.NET.Integration.Interfaces;
using Evdavia.NET.Types;

namespace MyAccountSystem
{
    [Serializable]
    public class BIIntegrator : Base
    {
        public override eConnectionTypes DatabaseSystemType => eConnectionTypes.Lookup_ixsaNix_ODBC_Declared_SQL_and_Pervasive_connections;
        public override ILicensor Licensing { get; } = new Licensor();
        public override IRepository Repository { get; } = new RepositoryFolder();
        public override IWhiteLabelling WhiteLabelling { get; } = new Labels();
        public override IFeatureSupport FeautrueSupport { get; } = new Features();
        public override IEvdaviaEvents AppEvents { get; } = new Events();

        [Serializable]
        class Licensor : MyIntegratedLicensing
        {
            public override bool AdministratorToolLicensed => false;
            public override long ReportManagerLicenses => 0;
            public override string RegisteredCompanyName => "";
            public override string IntegrationKey => "";
            public override string IntegrationPartner => "MyAccountSystem";
        }

        [Serializable]
        class RepositoryFolder : MyRepository
        {
            public override string Path => System.IO.Path.GetDirectoryName(new Uri(typeof(BIIntegrator).Assembly.CodeBase).LocalPath);
        }

        [Serializable]
        class Labels : MyWhiteLabelling
        {
            public override Image SplashScreenImage => null;
            public override string IntegratedProductName => "MyAccountSystem";
            public override string IntegratedProductVersion => "1";
        }

        [Serializable] class Features : MyFeatureSupport { }
        [Serializable] class Events : MyApplicationEvents { }
    }
}

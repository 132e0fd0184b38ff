// Stands in for the bank-feed service's common library: the app, company and account details the host hands over.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using Sage.BankingCloud.Client.Interfaces;
using Sage.BankingCloud.Common.UI;

namespace Sage.BankingCloud.Common
{
    public static class LogFactory
    {
        private class TraceLogger : ILogger
        {
            public void Error(string message) => Trace.TraceError(message);
        }

        public static ILogger GetLogger() => new TraceLogger();
    }
}

namespace Sage.BankingCloud.Common.BusinessLogic
{
    public class DefaultAppInfo
    {
        public IntPtr AppWindow { get; set; }
        public string EmbeddedResource { get; set; }
        public string ProductName { get; set; }
        public string LearnMoreURL { get; set; }
        public string SupportNumber { get; set; }
        public Icon AppIcon { get; set; }
        public bool MultipleAccounts { get; set; }
        public string WebUIEndpoint { get; set; }
        public IBrowser CustomBrowser { get; set; }
        public ILogger Logger { get; set; }
    }

    public class DefaultCompanyInfo
    {
        public string CompanyName { get; set; }
        public string ZipCode { get; set; }
        public string UserID { get; set; }
        public string StdIndustryCode { get; set; }
        public string VatNumber { get; set; }
        public string CrmID { get; set; }
    }

    public class DefaultBankCloudDetails
    {
        public string ProductSigningKey { get; set; }
        public string ProductID { get; set; }
        public string ProviderHeader { get; set; }
        public string APIEndpoint { get; set; }
        public string APITokenServiceEndpoint { get; set; }
        public string APIRegion { get; set; }
        public string AdminUserID { get; set; }
        public Dictionary<string, string> ClientData { get; set; }
        public Dictionary<string, string> LicenseData { get; set; }
        public IKeyStorage SigningKey { get; set; }
        public virtual string OrgID { get; set; }
        public string CompanyID { get; set; }
        public string BankAccountID { get; set; }
    }

    /// <summary>Keeps the details of the account the setup pages add or update.</summary>
    public class DefaultBankCloudCrudManager
    {
        public DefaultBankCloudCrudManager(DefaultBankCloudDetails details, DefaultCompanyInfo companyInfo, bool multipleAccounts)
        {
            ProductBankCloudDetails = details;
            CompanyInfo = companyInfo;
        }

        public DefaultBankCloudDetails ProductBankCloudDetails { get; }
        public DefaultCompanyInfo CompanyInfo { get; }
        public bool AccountUpdated { get; private set; }

        public void NotifyAddUpdateBankAccount(string bankAccountId, string status)
        {
            ProductBankCloudDetails.BankAccountID = bankAccountId;
            // An account still waiting for the bank's authorisation is not counted as updated.
            AccountUpdated = !string.IsNullOrEmpty(bankAccountId) && !string.Equals(status, "authRequired", StringComparison.OrdinalIgnoreCase);
        }
    }

    public class StatusResult
    {
        public StatusResult(bool success, string message)
        {
            Success = success;
            Message = message;
        }

        public bool Success { get; set; }
        public string Message { get; set; }
    }
}

namespace Sage.BankingCloud.Common.UI.TxnImport
{
    public static class BankAccountModelHelpers
    {
        /// <summary>Banks reached through an aggregator rather than a direct feed need the user to re-authorise now and then.</summary>
        public static bool IsIndirectBank(string dataProvider) => string.Equals(dataProvider, "indirect", StringComparison.OrdinalIgnoreCase);
    }
}

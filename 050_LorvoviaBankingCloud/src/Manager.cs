/*
 * Drives the desktop side of a bank-feed connection: it builds app-info, company and auth objects
 * from settings, and wraps one API client whose asynchronous calls are blocked on with message
 * pumping. The constructor reads the environment from settings and then configures the client,
 * whose addresses come from URL properties that fall back to per-environment constants. The
 * account and company lists are read page by page with skip/top until no next link is returned,
 * and transactions are read in index ranges that start after the ID the caller passes in. A
 * case-insensitive set remembers indirect banks re-authenticated in this session so the reauth
 * dialog is not repeated; entries are dropped when a download reaches the end or fails, and when
 * an account is disconnected. The manager also acts as the client's key storage, keeping tokens in
 * secure settings.
 */
using Sage.BankingCloud.Client;
using Sage.BankingCloud.Common.BusinessLogic;
using Sage.BankingCloud.Common.UI;
using Sage.BankingCloud.Common.UI.SetupAccount;
using Lorvovia.BankingCloud.Common;
using System;
using System.Collections.Generic;
using Sage.BankingCloud.Client.Interfaces;
using Sage.BankingCloud.Client.Authenticators;
using Sage.BankingCloud.Client.Models;
using Sage.BankingCloud.Common;
using Lorvovia.BankingCloud.Interfaces;
using Lorvovia.BankingCloud.Properties;
using System.Linq;
using Sage.BankingCloud.Common.UI.TxnImport;
using System.Net;
using System.Runtime.InteropServices;

namespace Lorvovia.BankingCloud
{
  public class Manager : IKeyStorage, IKeyStorageWithContext
  {
    /// <summary>
    /// Chosen once in the constructor, and the URL properties derive their defaults from it.
    /// </summary>
    private readonly Environments _environments;
    private readonly ApiWrapper _wrapper;
    private readonly ISettings _settings;
    /// <summary>
    /// Zero means unset, so BatchSize falls back to the setting or to 100.
    /// </summary>
    private int _batchSize;
    /// <summary>
    /// Bank account IDs already re-authenticated in this session, compared case-insensitively so
    /// IDs that differ only in case count as one.
    /// </summary>
    private readonly HashSet<string> _authenticatedBanks =
        new HashSet<string>(StringComparer.OrdinalIgnoreCase);

    /// <summary>
    /// Supplies the app window when GenerateAppInfo is given a zero handle.
    /// </summary>
    [DllImport("user32.dll")]
    internal static extern IntPtr GetForegroundWindow();

    /// <summary>
    /// Registered with the client as its preview action and leaves the data unchanged.
    /// </summary>
    private static void PreviewActionHandler(ref ApiPreviewData data)
    {
    }

    /// <summary>
    /// Builds an index-range query, e.g. start 251 and end 351 give
    /// ?startIndex=251&amp;endIndex=351, since whole doubles format without a fraction.
    /// </summary>
    private static string BuildTransactionQuery(double startIndex, double endIndex)
    {
      return $"?startIndex={startIndex}&endIndex={endIndex}";
    }

    /// <summary>
    /// Builds a paging query, e.g. skip 200 and top 100 give ?$skip=200&amp;$top=100.
    /// </summary>
    private static string BuildPagingQuery(int skip, int top)
    {
      return $"?$skip={skip}&$top={top}";
    }

    /// <summary>
    /// Must run after Logger, _settings and _environments are assigned, because the client, the
    /// signing auth and the URL properties read them.
    /// </summary>
    private ApiWrapper InitializeApiWrapper()
    {
      var wrapper = new ApiWrapper(Logger,
        dataTransformer: null,
        authHandler: new RequestSigningAuth(Logger),
        providedKeyStorage: this);

      // Setup variables from environment
      wrapper.SetBankingCloudAPIBaseAddress(ApiServiceUrl);
      // Product and provider headers come from settings and are empty when not configured.
      wrapper.SetProductHeader(_settings.ReadValue(Constants.ProductIdKey, string.Empty));
      wrapper.SetProviderHeader(_settings.ReadValue(Constants.ProviderHeaderKey, string.Empty));
      wrapper.SetTokenServiceAPIBaseAddress(TokenServiceUrl);
      wrapper.SetPreviewAction(PreviewActionHandler);
      return wrapper;
    }

    // Returns true if the bank connection needs an auth refresh before transactions are pulled.
    // Conditions for requiring reauth:
    //   1. account is non-null and has a bank account id
    //   2. the bank uses indirect data flow
    //   3. the bank has not already been re-authenticated in this session
    //   4. the account always requires auth, or its status is "authRequired"
    //      (the debug setting forces the status to "authRequired")
    private bool BankRequiresReauth(BankAccount account)
    {
      if (account == null || string.IsNullOrEmpty(account.bankAccountId))
      {
        return false;
      }

      if (!BankAccountModelHelpers.IsIndirectBank(account.dataProvider))
      {
        return false;
      }

      if (_authenticatedBanks.Contains(account.bankAccountId))
      {
        return false;
      }

      // Debug mode changes the caller's account object itself, so the forced status is also seen
      // on the Account that DownloadBankTransactions returns.
      if (_settings.ReadValue(Constants.DebugModeKey, false))
      {
        account.status = Constants.AuthRequired;
      }

      return account.authAlwaysRequired
          || string.Equals(account.status, Constants.AuthRequired, StringComparison.OrdinalIgnoreCase);
    }

    private void CacheAuthenticatedBankId(string bankAccountId)
    {
      // Remembers that the bank was re-authenticated so the reauth dialog is not shown again
      // until the cached entry is removed.
      if (string.IsNullOrEmpty(bankAccountId) || _authenticatedBanks.Contains(bankAccountId))
      {
        return;
      }
      _authenticatedBanks.Add(bankAccountId);
    }

    /// <summary>
    /// Dropping the entry lets the next reauth check for that bank show the dialog again.
    /// </summary>
    private void UncacheAuthenticatedBankId(string bankAccountId)
    {
      if (string.IsNullOrEmpty(bankAccountId) || !_authenticatedBanks.Contains(bankAccountId))
      {
        return;
      }
      _authenticatedBanks.Remove(bankAccountId);
    }

    private static void SetSecurityProtocolTypes()
    {
      // Replaces the process-wide protocol setting with TLS 1.2 only, which affects every
      // ServicePointManager-based connection in the process.
      ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
    }

    public Manager()
    {
      // Assigned first because InitializeApiWrapper passes Logger to the client and to the signing
      // auth.
      Logger = LogFactory.GetLogger();
      SetSecurityProtocolTypes();
      // The environment and the wrapper setup both read these settings, so they must exist before
      // the next two steps.
      _settings = new MemorySettings();

      // Uses the QA environment as the default when no environment is configured.
      _environments = _settings.ReadValue(Constants.EnvironmentKey, Environments.Qa);

      _wrapper = InitializeApiWrapper();
    }

    /// <summary>
    /// A zero handle is replaced by the window that is in the foreground at call time; multiple
    /// accounts are turned off and a web-view browser sharing the manager's logger is supplied.
    /// </summary>
    public DefaultAppInfo GenerateAppInfo(IntPtr handle)
    {
      return new DefaultAppInfo
      {
        AppWindow = handle.Equals(IntPtr.Zero) ? GetForegroundWindow() : handle,
        EmbeddedResource = Constants.ResourceFile,
        ProductName = _settings.ReadValue(Constants.ProductNameKey, string.Empty),
        LearnMoreURL = _settings.ReadValue(Constants.LearnMoreUrlKey, string.Empty),
        SupportNumber = _settings.ReadValue(Constants.SupportNumberKey, string.Empty),
        AppIcon = Resources.Launch32,
        MultipleAccounts = false,
        WebUIEndpoint = WebUIEndpoint,
        CustomBrowser = new WebViewBrowser(Logger),
        Logger = Logger
      };
    }

    /// <summary>
    /// Blank or whitespace-only values are rejected just like null, each with
    /// ArgumentNullException, and the remaining company fields are set to the NullString constant.
    /// </summary>
    public DefaultCompanyInfo GenerateCompanyInfo(string name, string zipCode, string userId)
    {
      if (string.IsNullOrWhiteSpace(name))
      {
        throw new ArgumentNullException(nameof(name));
      }
      if (string.IsNullOrWhiteSpace(zipCode))
      {
        throw new ArgumentNullException(nameof(zipCode));
      }
      if (string.IsNullOrWhiteSpace(userId))
      {
        throw new ArgumentNullException(nameof(userId));
      }
      return new DefaultCompanyInfo
      {
        CompanyName = name,
        ZipCode = zipCode,
        UserID = userId,
        StdIndustryCode = Constants.NullString,
        VatNumber = Constants.NullString,
        CrmID = Constants.NullString
      };
    }

    /// <summary>
    /// Static and uses no manager state; it only checks both inputs before building the crud
    /// manager.
    /// </summary>
    public static DefaultBankCloudCrudManager GenerateCrudManager(DefaultBankCloudDetails auth, DefaultCompanyInfo companyInfo)
    {
      if (auth == null)
      {
        throw new ArgumentNullException(nameof(auth));
      }
      if (companyInfo == null)
      {
        throw new ArgumentNullException(nameof(companyInfo));
      }
      return new DefaultBankCloudCrudManager(auth, companyInfo, false);
    }

    /// <summary>
    /// Use this to generate your standard auth object with the given serial/customer numbers.
    /// </summary>
    /// <param name="serialNo">The serial number.</param>
    /// <param name="customerNo">The customer number.</param>
    /// <param name="adminEmail">Server will use this email address to send system information about the account.</param>
    /// <returns>The DefaultBankCloudDetails class that was created.</returns>
    public DefaultBankCloudDetails GenerateAuth(string serialNo, string customerNo, string adminEmail)
    {
      // Only the serial and customer numbers are required; a null admin email becomes an empty
      // AdminUserID.
      if (string.IsNullOrWhiteSpace(serialNo))
      {
        throw new ArgumentNullException(nameof(serialNo));
      }
      if (string.IsNullOrWhiteSpace(customerNo))
      {
        throw new ArgumentNullException(nameof(customerNo));
      }

      // Built on the same settings, so its OrgID reads and writes the secure Organization entry;
      // the manager itself serves as signing-key storage, and the region is fixed to US.
      var auth = new BankCloudDetails(_settings)
      {
        ProductSigningKey = string.Empty,
        ProductID = _settings.ReadValue(Constants.ProductIdKey, string.Empty),
        ProviderHeader = _settings.ReadValue(Constants.ProviderHeaderKey, string.Empty),
        APIEndpoint = ApiServiceUrl,
        APITokenServiceEndpoint = TokenServiceUrl,
        APIRegion = "US",
        AdminUserID = adminEmail ?? string.Empty,
        ClientData = new Dictionary<string, string>(),
        LicenseData = new Dictionary<string, string>(),
        SigningKey = this
      };

      // The dictionaries were just created, so Add cannot meet an existing key here.
      auth.LicenseData.Add("accountNumber", customerNo);
      auth.LicenseData.Add("serialNumber", serialNo);

      // The admin email is prefilled only when given, e.g. a null adminEmail leaves AdminUserID
      // empty and adds no PREPOP_ADMIN_EMAIL entry.
      if (!string.IsNullOrEmpty(adminEmail))
      {
        auth.ClientData.Add("PREPOP_ADMIN_EMAIL", auth.AdminUserID);
      }

      return auth;
    }

    /// <summary>
    /// All five identifiers must be non-blank. The account is fetched first to learn its data
    /// provider, the session reauth entry is dropped, and the call blocks until the delete
    /// completes.
    /// </summary>
    public StatusResult DisconnectBankAccount(DefaultBankCloudDetails auth)
    {
      if (auth == null)
      {
        throw new ArgumentNullException(nameof(auth));
      }
      if (string.IsNullOrWhiteSpace(auth.AdminUserID))
      {
        throw new ArgumentNullException(nameof(auth.AdminUserID));
      }
      if (string.IsNullOrWhiteSpace(auth.OrgID))
      {
        throw new ArgumentNullException(nameof(auth.OrgID));
      }
      if (string.IsNullOrWhiteSpace(auth.CompanyID))
      {
        throw new ArgumentNullException(nameof(auth.CompanyID));
      }
      if (string.IsNullOrWhiteSpace(auth.BankAccountID))
      {
        throw new ArgumentNullException(nameof(auth.BankAccountID));
      }

      var account = _wrapper
        .GetBankAccountAsync(auth.AdminUserID, auth.OrgID, auth.CompanyID, auth.BankAccountID, string.Empty)
        .WaitWithPumpingResult();

      var isIndirect = BankAccountModelHelpers.IsIndirectBank(account.dataProvider);
      var status = new StatusResult(true, null);

      // For a direct bank the result still reports success but carries a note that the bank must
      // also cancel its authorization.
      if (!isIndirect)
      {
        status.Message = "You can disconnect from Sage Bank Feeds; however, you also need to contact your bank to cancel authorization.";
      }

      // Clears the cache using the ID the service returned for the account, not
      // auth.BankAccountID.
      UncacheAuthenticatedBankId(account.bankAccountId);
      _wrapper.DeleteBankAccountAsync(auth.AdminUserID, auth.OrgID, auth.CompanyID, auth.BankAccountID).WaitWithPumping();

      return status;
    }

    /// <summary>
    /// Succeeds only when the wizard returns OK and leaves a non-blank bank account ID in the crud
    /// manager's details.
    /// </summary>
    public static bool SetupBankAccount(DefaultAppInfo appInfo, DefaultBankCloudCrudManager crudManager)
    {
      if (appInfo == null)
      {
        throw new ArgumentNullException(nameof(appInfo));
      }

      if (crudManager == null)
      {
        throw new ArgumentNullException(nameof(crudManager));
      }

      var result = SetupAccount.ShowWizard(appInfo, crudManager);
      if (result != HttpStatusCode.OK)
      {
        return false;
      }

      return !string.IsNullOrWhiteSpace(crudManager.ProductBankCloudDetails.BankAccountID);
    }

    /// <summary>
    /// Gets a specific bank account based on the account number.
    /// </summary>
    /// <param name="auth">The DefaultBankCloudDetails details for this request.</param>
    /// <returns>The requested bank account.</returns>
    public BankAccount GetBankAccount(DefaultBankCloudDetails auth)
    {
      if (auth == null)
      {
        throw new ArgumentNullException(nameof(auth));
      }
      if (string.IsNullOrWhiteSpace(auth.AdminUserID))
      {
        throw new ArgumentNullException(nameof(auth.AdminUserID));
      }
      if (string.IsNullOrWhiteSpace(auth.OrgID))
      {
        throw new ArgumentNullException(nameof(auth.OrgID));
      }
      if (string.IsNullOrWhiteSpace(auth.CompanyID))
      {
        throw new ArgumentNullException(nameof(auth.CompanyID));
      }
      if (string.IsNullOrWhiteSpace(auth.BankAccountID))
      {
        throw new ArgumentNullException(nameof(auth.BankAccountID));
      }

      return _wrapper
        .GetBankAccountAsync(auth.AdminUserID, auth.OrgID, auth.CompanyID, auth.BankAccountID, string.Empty)
        .WaitWithPumpingResult();
    }

    /// <summary>
    /// This function will return the list of bank accounts for the given customer.
    /// </summary>
    /// <param name="auth">The DefaultBankCloudDetails details for this request.</param>
    /// <returns>The bank accounts that were found for the customer.</returns>
    public IList<BankAccount> GetBankAccounts(DefaultBankCloudDetails auth)
    {
      if (auth == null)
      {
        throw new ArgumentNullException(nameof(auth));
      }
      if (string.IsNullOrWhiteSpace(auth.AdminUserID))
      {
        throw new ArgumentNullException(nameof(auth.AdminUserID));
      }
      if (string.IsNullOrWhiteSpace(auth.OrgID))
      {
        throw new ArgumentNullException(nameof(auth.OrgID));
      }
      if (string.IsNullOrWhiteSpace(auth.CompanyID))
      {
        throw new ArgumentNullException(nameof(auth.CompanyID));
      }

      // The page length is read once so all pages use the same size, e.g. with 100 the queries run
      // skip 0, 100, 200 and so on until a response has no next link.
      var skip = 0;
      var top = BatchSize;
      var bankAccounts = _wrapper.GetBankAccountsAsync(auth.AdminUserID, auth.OrgID, auth.CompanyID, BuildPagingQuery(skip, top)).WaitWithPumpingResult();
      var accounts = new List<BankAccount>();
      accounts.AddRange(bankAccounts.items);

      // Keep looping until we have received all accounts
      while (!string.IsNullOrEmpty(bankAccounts.next))
      {
        skip += top;
        bankAccounts = _wrapper.GetBankAccountsAsync(auth.AdminUserID, auth.OrgID, auth.CompanyID, BuildPagingQuery(skip, top)).WaitWithPumpingResult();
        accounts.AddRange(bankAccounts.items);
      }

      return accounts;
    }

    /// <summary>
    /// Gets a specific company based on the company ID.
    /// </summary>
    /// <param name="auth">The DefaultBankCloudDetails details for this request.</param>
    /// <returns>The requested company.</returns>
    public Company GetCompany(DefaultBankCloudDetails auth)
    {
      if (auth == null)
      {
        throw new ArgumentNullException(nameof(auth));
      }
      if (string.IsNullOrWhiteSpace(auth.AdminUserID))
      {
        throw new ArgumentNullException(nameof(auth.AdminUserID));
      }
      if (string.IsNullOrWhiteSpace(auth.OrgID))
      {
        throw new ArgumentNullException(nameof(auth.OrgID));
      }
      if (string.IsNullOrWhiteSpace(auth.CompanyID))
      {
        throw new ArgumentNullException(nameof(auth.CompanyID));
      }

      return _wrapper
        .GetCompanyAsync(auth.AdminUserID, auth.OrgID, auth.CompanyID, string.Empty)
        .WaitWithPumpingResult();
    }

    /// <summary>
    /// This function will return the list of companies available for the customer.
    /// </summary>
    /// <param name="auth">The DefaultBankCloudDetails details for this request.</param>
    /// <returns>The companies that were found for the customer.</returns>
    public IList<Company> GetCompanies(DefaultBankCloudDetails auth)
    {
      if (auth == null)
      {
        throw new ArgumentNullException(nameof(auth));
      }
      if (string.IsNullOrWhiteSpace(auth.AdminUserID))
      {
        throw new ArgumentNullException(nameof(auth.AdminUserID));
      }
      if (string.IsNullOrWhiteSpace(auth.OrgID))
      {
        throw new ArgumentNullException(nameof(auth.OrgID));
      }

      // Same paging scheme as GetBankAccounts, but scoped to the organization and not to a
      // company.
      var skip = 0;
      var top = BatchSize;
      var companies = _wrapper.GetCompaniesAsync(auth.AdminUserID, auth.OrgID, BuildPagingQuery(skip, top)).WaitWithPumpingResult();
      var collectedCompanies = new List<Company>();
      collectedCompanies.AddRange(companies.items);

      // Keep looping until we have received all companies
      while (!string.IsNullOrEmpty(companies.next))
      {
        skip += top;
        companies = _wrapper.GetCompaniesAsync(auth.AdminUserID, auth.OrgID, BuildPagingQuery(skip, top)).WaitWithPumpingResult();
        collectedCompanies.AddRange(companies.items);
      }

      return collectedCompanies;
    }

    /// <summary>
    /// This function will return the organization for the given customer.
    /// </summary>
    /// <param name="auth">The DefaultBankCloudDetails details for this request.</param>
    /// <returns>The requested organization.</returns>
    public Organisation GetOrganization(DefaultBankCloudDetails auth)
    {
      if (auth == null)
      {
        throw new ArgumentNullException(nameof(auth));
      }
      if (string.IsNullOrWhiteSpace(auth.AdminUserID))
      {
        throw new ArgumentNullException(nameof(auth.AdminUserID));
      }
      if (string.IsNullOrWhiteSpace(auth.OrgID))
      {
        throw new ArgumentNullException(nameof(auth.OrgID));
      }

      return _wrapper
        .GetOrganisationAsync(auth.AdminUserID, auth.OrgID, string.Empty)
        .WaitWithPumpingResult();
    }

    /// <summary>
    /// Fetches one batch of transactions after lastTransId. The account is always refetched first;
    /// a pending account, or a reauth that does not both return OK and update the account, gives
    /// back a result with no transactions and TransactionEof still true from its constructor.
    /// </summary>
    public BankCloudTransactions DownloadBankTransactions(DefaultAppInfo appInfo, DefaultBankCloudCrudManager crudManager, string lastTransId)
    {
      if (appInfo == null)
      {
        throw new ArgumentNullException(nameof(appInfo));
      }

      if (crudManager == null)
      {
        throw new ArgumentNullException(nameof(crudManager));
      }

      // The IDs for every request in this method come from the crud manager's details and are not
      // checked here.
      var auth = crudManager.ProductBankCloudDetails;

      // Grab the latest bank information
      var bankAccount = _wrapper.GetBankAccountAsync(
        auth.AdminUserID,
        auth.OrgID,
        auth.CompanyID,
        auth.BankAccountID,
        string.Empty).WaitWithPumpingResult();

      var result = new BankCloudTransactions
      {
        Account = bankAccount
      };

      if (string.Equals(bankAccount.status, Constants.AccountPending, StringComparison.OrdinalIgnoreCase))
      {
        return result; // still processing on previous request
      }

      // Bank needs re-authentication before we can pull transactions - show the reauth dialog first.
      if (BankRequiresReauth(bankAccount))
      {
        // Runs before the ID is cached, so a failed or cancelled reauth leaves the bank eligible
        // for the dialog on the next call.
        var reauth = SetupAccount.IndirectReAuth(appInfo, crudManager, fromCloudLaunch: true);
        if (reauth != HttpStatusCode.OK || !crudManager.AccountUpdated)
        {
          return result;
        }
        // Caching stops later batches in this session from prompting again until the download
        // reaches the end or fails.
        CacheAuthenticatedBankId(bankAccount.bankAccountId);
        // Refresh succeeded - mark the in-memory copy as active.
        bankAccount.status = Constants.Active;
      }

      try
      {
        double downloadStart;
        // Blank or non-numeric IDs start at 1; e.g. with BatchSize 100, "250" gives start 251 and
        // end 351, while "0" or a negative value gives start 1 and end 101.
        if (!string.IsNullOrWhiteSpace(lastTransId) && double.TryParse(lastTransId, out var lastIndex))
        {
          downloadStart = lastIndex < 1 ? 1 : lastIndex + 1;
        }
        else
        {
          downloadStart = 1;
        }
        var downloadEnd = downloadStart + BatchSize;

        var transactions = _wrapper.GetTransactionsAsync(
          auth.AdminUserID,
          auth.OrgID,
          auth.CompanyID,
          auth.BankAccountID,
          BuildTransactionQuery(downloadStart, downloadEnd)).WaitWithPumpingResult();

        result.AddRange(transactions.bankTransactionList.transactions);
        // A missing next link marks the end of the data; otherwise the caller can pass the
        // result's LastTransactionId back as lastTransId to fetch the next range.
        result.TransactionEof = string.IsNullOrEmpty(transactions.bankTransactionList.next);

        // All transactions downloaded: forget the cached re-authentication.
        if (result.TransactionEof)
        {
          UncacheAuthenticatedBankId(bankAccount.bankAccountId);
        }
      }
      catch
      {
        // Any failure in the range fetch or in reading the response drops the cache entry so the
        // next download checks reauth again, then the original exception is rethrown.
        UncacheAuthenticatedBankId(bankAccount.bankAccountId);
        throw;
      }

      return result;
    }

    /// <summary>
    /// This function will refresh the token that was used for authentication.
    /// </summary>
    /// <param name="appInfo">App info for this product.</param>
    /// <param name="crudManager">The crud manager to use.</param>
    /// <returns>True if the token was refreshed successfully.</returns>
    public static bool ManualKeyRefresh(DefaultAppInfo appInfo, DefaultBankCloudCrudManager crudManager)
    {
      if (appInfo == null)
      {
        throw new ArgumentNullException(nameof(appInfo));
      }

      if (crudManager == null)
      {
        throw new ArgumentNullException(nameof(crudManager));
      }

      // Hands the current admin user and signing key to the setup UI; for details built by
      // GenerateAuth that signing key is this manager.
      return SetupAccount.ManualSigningKeyRefresh(appInfo,
        crudManager,
        "Please contact support to update the email address associated with your Sage Bank Feeds account.",
        crudManager.ProductBankCloudDetails.AdminUserID,
        crudManager.ProductBankCloudDetails.SigningKey);
    }

    public string OrganizationId
    {
      // Kept in the secure store, and empty when nothing has been written.
      get => _settings.ReadSecureValue(Constants.OrganizationKey, string.Empty);
      set => _settings.WriteSecureValue(Constants.OrganizationKey, value);
    }

    /// <summary>
    /// Same secure entry as the context-free ReadKey and WriteKey.
    /// </summary>
    public string Token
    {
      get => ReadKey();
      set => WriteKey(value);
    }

    // A setting of the same name points the client at another address than the environment's.
    public string ApiServiceUrl => _settings.ReadValue("ApiServiceUrl", Constants.ApiServiceUrl(_environments));
    public string TokenServiceUrl => _settings.ReadValue("TokenServiceUrl", Constants.TokenServiceUrl(_environments));
    public string WebUIEndpoint => _settings.ReadValue("WebUIEndpoint", Constants.WebUIEndpoint(_environments));
    public ILogger Logger { get; }

    public int BatchSize
    {
      // A nonzero assigned value wins; otherwise the setting, defaulting to 100, is read on every
      // access, and assigning 0 restores that fallback.
      get => _batchSize != 0 ? _batchSize : _settings.ReadValue(Constants.BatchSizeKey, 100);
      set => _batchSize = value;
    }

    public string ReadKey()
    {
      return _settings.ReadSecureValue(Constants.TokenKey, string.Empty);
    }

    public string ReadKey(object context)
    {
      // A null context uses the default token key; otherwise the context's ToString() value names
      // the entry, so different contexts keep separate keys.
      return _settings.ReadSecureValue(context?.ToString() ?? Constants.TokenKey, string.Empty);
    }

    public void WriteKey(string key)
    {
      _settings.WriteSecureValue(Constants.TokenKey, key);
    }

    public void WriteKey(object context, string key)
    {
      // Chooses the key the same way as ReadKey(object), so a write and a later read with the same
      // context use the same entry.
      _settings.WriteSecureValue(context?.ToString() ?? Constants.TokenKey, key);
    }
  }
}

// Stands in for the bank-feed service's client library: the REST client of the bank-feed service.
using System;
using System.Net.Http;
using System.Threading.Tasks;
using Newtonsoft.Json;
using Sage.BankingCloud.Client.Authenticators;
using Sage.BankingCloud.Client.Interfaces;
using Sage.BankingCloud.Client.Models;

namespace Sage.BankingCloud.Client
{
    /// <summary>What a request is about to do, shown to the preview action before it is sent.</summary>
    public struct ApiPreviewData
    {
        public string Method;
        public string Url;
    }

    public delegate void PreviewAction(ref ApiPreviewData data);

    public class ApiWrapper
    {
        private static readonly HttpClient Http = new HttpClient();
        private readonly ILogger _logger;
        private readonly RequestSigningAuth _authHandler;
        private readonly IKeyStorage _keyStorage;
        private string _baseAddress, _productHeader, _providerHeader, _tokenServiceAddress;
        private PreviewAction _previewAction;

        public ApiWrapper(ILogger logger, object dataTransformer, RequestSigningAuth authHandler, IKeyStorage providedKeyStorage)
        {
            _logger = logger;
            _authHandler = authHandler;
            _keyStorage = providedKeyStorage;
        }

        public void SetBankingCloudAPIBaseAddress(string address) => _baseAddress = address.TrimEnd('/');
        public void SetProductHeader(string value) => _productHeader = value;
        public void SetProviderHeader(string value) => _providerHeader = value;
        public void SetTokenServiceAPIBaseAddress(string address) => _tokenServiceAddress = address;
        public void SetPreviewAction(PreviewAction action) => _previewAction = action;

        public Task<BankAccount> GetBankAccountAsync(string userId, string orgId, string companyId, string bankAccountId, string query)
            => SendAsync<BankAccount>(HttpMethod.Get, userId, $"/organisations/{orgId}/companies/{companyId}/bankAccounts/{bankAccountId}{query}");

        public Task<PagedList<BankAccount>> GetBankAccountsAsync(string userId, string orgId, string companyId, string query)
            => SendAsync<PagedList<BankAccount>>(HttpMethod.Get, userId, $"/organisations/{orgId}/companies/{companyId}/bankAccounts{query}");

        public Task<Company> GetCompanyAsync(string userId, string orgId, string companyId, string query)
            => SendAsync<Company>(HttpMethod.Get, userId, $"/organisations/{orgId}/companies/{companyId}{query}");

        public Task<PagedList<Company>> GetCompaniesAsync(string userId, string orgId, string query)
            => SendAsync<PagedList<Company>>(HttpMethod.Get, userId, $"/organisations/{orgId}/companies{query}");

        public Task<Organisation> GetOrganisationAsync(string userId, string orgId, string query)
            => SendAsync<Organisation>(HttpMethod.Get, userId, $"/organisations/{orgId}{query}");

        public Task<BankTransactions> GetTransactionsAsync(string userId, string orgId, string companyId, string bankAccountId, string query)
            => SendAsync<BankTransactions>(HttpMethod.Get, userId, $"/organisations/{orgId}/companies/{companyId}/bankAccounts/{bankAccountId}/transactions{query}");

        public Task DeleteBankAccountAsync(string userId, string orgId, string companyId, string bankAccountId)
            => SendAsync<object>(HttpMethod.Delete, userId, $"/organisations/{orgId}/companies/{companyId}/bankAccounts/{bankAccountId}");

        private async Task<T> SendAsync<T>(HttpMethod method, string userId, string path)
        {
            var preview = new ApiPreviewData { Method = method.Method, Url = _baseAddress + path };
            _previewAction?.Invoke(ref preview);
            using (var request = new HttpRequestMessage(new HttpMethod(preview.Method), preview.Url))
            {
                request.Headers.Add("X-Product", _productHeader ?? string.Empty);
                request.Headers.Add("X-Provider", _providerHeader ?? string.Empty);
                request.Headers.Add("X-User", userId ?? string.Empty);
                _authHandler?.Authenticate(request, _keyStorage);
                using (var response = await Http.SendAsync(request).ConfigureAwait(false))
                {
                    var body = await response.Content.ReadAsStringAsync().ConfigureAwait(false);
                    if (!response.IsSuccessStatusCode)
                    {
                        _logger?.Error($"{preview.Method} {preview.Url}: {(int)response.StatusCode} {body}");
                        throw new HttpRequestException($"The bank feed service answered {(int)response.StatusCode} {response.ReasonPhrase}.");
                    }
                    return string.IsNullOrEmpty(body) ? default(T) : JsonConvert.DeserializeObject<T>(body);
                }
            }
        }
    }
}

// Stands in for the bank-feed service's client library: signs each request with the stored access token.
using System.Net.Http;
using System.Net.Http.Headers;
using Sage.BankingCloud.Client.Interfaces;

namespace Sage.BankingCloud.Client.Authenticators
{
    public class RequestSigningAuth
    {
        private readonly ILogger _logger;

        public RequestSigningAuth(ILogger logger)
        {
            _logger = logger;
        }

        internal void Authenticate(HttpRequestMessage request, IKeyStorage keyStorage)
        {
            var token = keyStorage?.ReadKey();
            if (string.IsNullOrEmpty(token))
            {
                _logger?.Error("No access token is stored; the request goes unsigned.");
                return;
            }
            request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", token);
        }
    }
}

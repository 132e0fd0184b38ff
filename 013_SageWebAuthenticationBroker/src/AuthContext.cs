using Newtonsoft.Json;
using Sage.WebAuthenticationBroker.Extensions;
using Sage.WebAuthenticationBroker.Interfaces;
using Sage.WebAuthenticationBroker.Models;
using Sage.WebAuthenticationBroker.Utility;
using System;
using System.Collections.Generic;
using System.Net.Http;
using System.Text;
using System.Threading.Tasks;

namespace Sage.WebAuthenticationBroker
{
    /// <summary>
    /// Handles the OAuth authentication workflow for performing the actual authentication
    /// against the OAuth server. It uses the system broker to perform the authentication.
    /// </summary>
    public class AuthContext : IAuthContext
    {
        private const string ErrorDescription = "error_description";
        private const string Error = "error";
        private const string AccessTokenName = "access_token";
        private const string RefreshTokenName = "refresh_token";
        private const string IdTokenName = "id_token";
        private const string ExpiresInName = "expires_in";
        private const string ScopeName = "scope";
        private const string FormExchange = "Form";
        private const string JsonExchange = "Json";
        private const string PkceNone = "None";
        private const string CodeName = "code";
        private const string StateName = "state";
        private PkceCode _pkce;
        /// <summary>
        /// This holds every key of the last token response. It is cleared in each Pre* step, so
        /// LoadResponse can use Add without meeting keys from an earlier response.
        /// </summary>
        private readonly Dictionary<string, object> _response = new Dictionary<string, object>();
        private readonly Dictionary<string, string> _extra = new Dictionary<string, string>();
        private string _exchange = FormExchange;

        /// <summary>
        /// Constructor.
        /// </summary>
        public AuthContext()
        {
            LastError = string.Empty;
        }

        /// <summary>
        /// Adds extra query parameters to the authentication URL.
        /// </summary>
        /// <param name="name">The parameter name.</param>
        /// <param name="value">The parameter value.</param>
        /// <remarks>
        /// This can only been used to add unique new query parameters, not to replace an
        /// existing parameter such as client_id.
        /// </remarks>
        public void AddExtra(string name, string value)
        {
            if (string.IsNullOrWhiteSpace(name))
            {
                throw new ArgumentNullException("name");
            }
            if (string.IsNullOrWhiteSpace(value))
            {
                throw new ArgumentNullException("value");
            }

            // A duplicate name makes Dictionary.Add throw ArgumentException. Call ClearExtra to
            // replace values.
            _extra.Add(name, value);
        }

        /// <summary>
        /// Performs an authentication using the system broker. Required settings must still
        /// be set prior to performing the authentication.
        /// </summary>
        /// <remarks>
        /// <para>
        /// Settings validated: AuthorizationEndpoint, ClientId, RedirectUri, TokenEndpoint.
        /// </para>
        /// </remarks>
        /// <returns>Returns true if authentication succeeded. To determine next steps,
        /// check whether the Authenticated property is true. If that property is falses
        /// the LastError property will contain a result string.</returns>
        public bool Authenticate()
        {
            try
            {
                // PreAuthenticate resets the tokens and sets LastError itself. It reports failure
                // by returning false, not by throwing.
                if (false == PreAuthenticate())
                {
                    return false;
                }

                var url = BuildRequest();
                var webAuthResult = WebAuthenticationBroker.Authenticate(WebAuthenticationOptions.UseTitle, url, RedirectUri);
                // A cancel is turned into an exception so the catch below records its message in
                // LastError.
                if (WebAuthenticationStatus.UserCancel == webAuthResult.ResponseStatus)
                {
                    throw new OperationCanceledException();
                }

                if (WebAuthenticationStatus.ErrorHttp == webAuthResult.ResponseStatus)
                {
                    throw new ApplicationException($"Status code {webAuthResult.ResponseErrorDetail}.");
                }

                var response = webAuthResult.ParseResponse();
                var code = response.Get(CodeName);
                // Success needs both a non-blank code and a success status. error_description is
                // preferred over the terser error field.
                if (string.IsNullOrWhiteSpace(code) || !webAuthResult.IsSuccess())
                {
                    var error = response.Get(ErrorDescription) ?? response.Get(Error);
                    if (null == error)
                    {
                        error = "Authentication failed with an unknown exception.";
                    }

                    throw new ApplicationException(error);
                }

                // State is checked only when the caller set one. An exact, case-sensitive match is
                // required.
                if (!string.IsNullOrWhiteSpace(State)
                    && false == string.Equals(State, response.Get(StateName)))
                {
                    throw new ApplicationException("Invalid state returned in the redirect.");
                }

                var request = new TokenRequest()
                {
                    GrantType = "authorization_code",
                    ClientId = ClientId,
                    ClientSecret = ClientSecret,
                    AuthorizationCode = code,
                    CodeVerifier = _pkce?.CodeVerifier,
                    Audience = Audience,
                    RedirectUri = RedirectUri
                };

                // This blocks until the token request finishes. ExecuteTask rethrows the inner
                // exception so LastError gets the server's message.
                var result = this.ExecuteTask(GetTokenResponse(request));
                LoadResponse(result);
                // Authenticated is set only after the response has loaded, so any failure above
                // leaves it false.
                Authenticated = true;
            }
            catch (Exception e)
            {
                // All failures end here. The method reports them through the return value and
                // LastError and never throws to the caller.
                LastError = e.Message;
                return false;
            }
            return true;
        }

        /// <summary>
        /// Performs an authentication using the refresh token.
        /// </summary>
        /// <param name="refreshToken">The refresh token from a previous authentication.</param>
        /// <returns>Returns true if authentication succeeded. To determine next steps,
        /// check whether the Authenticated property is true. If that property is falses
        /// the LastError property will contain a result string.</returns>
        public bool Authenticate(string refreshToken)
        {
            try
            {
                // A missing token is reported through LastError and a false return like any other
                // failure.
                if (string.IsNullOrEmpty(refreshToken))
                {
                    throw new ArgumentNullException("refreshToken");
                }

                // PreRefresh empties RefreshToken first. If the server returns no new refresh
                // token, the property stays empty even though one was passed in.
                if (false == PreRefresh())
                {
                    return false;
                }

                var request = new TokenRequest()
                {
                    GrantType = RefreshTokenName,
                    ClientId = ClientId,
                    ClientSecret = ClientSecret,
                    RedirectUri = RedirectUri,
                    RefreshToken = refreshToken,
                    Audience = Audience,
                    Scope = Scope
                };

                var result = this.ExecuteTask(GetTokenResponse(request));
                LoadResponse(result);
                Authenticated = true;
            }
            catch (Exception e)
            {
                LastError = e.Message;
                return false;
            }
            return true;
        }

        /// <summary>
        /// Performs an authentication using OAuth client credentials. Required settings must
        /// still be set prior to performing the authentication.
        /// </summary>
        /// <remarks>
        /// <para>
        /// Settings validated: ClientId, ClientSecret, TokenEndpoint.
        /// </para>
        /// </remarks>
        /// <returns>Returns true if authentication succeeded. To determine next steps,
        /// check whether the Authenticated property is true. If that property is falses
        /// the LastError property will contain a result string.</returns>
        public bool AuthenticateClient()
        {
            try
            {
                // Only this flow requires ClientSecret. No RedirectUri or browser step is
                // involved.
                if (false == PreAuthenticateClient())
                {
                    return false;
                }

                var request = new TokenRequest()
                {
                    GrantType = "client_credentials",
                    ClientId = ClientId,
                    ClientSecret = ClientSecret,
                    Audience = Audience,
                    Scope = Scope
                };

                var result = this.ExecuteTask(GetTokenResponse(request));
                LoadResponse(result);
                Authenticated = true;
            }
            catch (Exception e)
            {
                LastError = e.Message;
                return false;
            }
            return true;
        }

        /// <summary>
        /// Clears the collection of extra query parameters.
        /// </summary>
        public void ClearExtra()
        {
            _extra.Clear();
        }

        /// <summary>
        /// Gets the current OAuth access token. Available after a successful authentication
        /// when the response type includes 'token'. When not available it is an empty string.
        /// </summary>
        public string AccessToken
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets the time when the current access token expires.
        /// </summary>
        public DateTime AccessTokenExpires
        {
            get;
            private set;
        }

        /// <summary>
        /// The OAuth authorization endpoint to use with the workflow.
        /// </summary>
        public string AuthorizationEndpoint
        {
            get;
            set;
        }

        /// <summary>
        /// The OAuth audience for the request.
        /// </summary>
        public string Audience
        {
            get;
            set;
        }

        /// <summary>
        /// Returns the authenticated status of this context.
        /// </summary>
        public bool Authenticated
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets or sets the OAuth client identifier for the request.
        /// </summary>
        public string ClientId
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the OAuth client secret for the request. Can be empty for implicit,
        /// native, or SPA clients.
        /// </summary>
        public string ClientSecret
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the type of PKCE code challenge to use or none to disable the feature.
        /// </summary>
        /// <remarks>Valid values are S256, Plain, or None.</remarks>
        public string CodeChallenge
        {
            get
            {
                return (null != _pkce) ? _pkce.ChallengeType : PkceNone;
            }
            set
            {
                // Null, empty or "None" in any case disables PKCE.
                if (string.IsNullOrEmpty(value) || string.Equals(PkceNone, value, StringComparison.OrdinalIgnoreCase))
                {
                    _pkce = null;
                }
                else if (string.Equals(PkceCodeType.Plain.ToString(), value, StringComparison.OrdinalIgnoreCase))
                {
                    _pkce = new PkceCode(PkceCodeType.Plain);
                }
                else if (string.Equals(PkceCodeType.S256.ToString(), value, StringComparison.OrdinalIgnoreCase))
                {
                    _pkce = new PkceCode(PkceCodeType.S256);
                }
                else
                {
                    // LastError is set before throwing, and the previous PKCE setting stays in
                    // place.
                    LastError = "Invalid code challenge type specified.";
                    throw new ArgumentException("Invalid code challenge type specified.");
                }
            }
        }

        /// <summary>
        /// Gets or sets the format used when exchanging the authorization code for a token.
        /// </summary>
        /// <remarks>
        /// <para>
        /// The default is Form which conforms to RFC 6749 and works with many OAuth servers.
        /// </para>
        /// <para>
        /// Allowable values are Form and Json.
        /// </para>
        /// </remarks>
        public string CodeExchangeFormat
        {
            get
            {
                return _exchange;
            }
            set
            {
                // Matching ignores case, and the canonical spelling is stored. An invalid value
                // leaves the previous format unchanged.
                if (string.Equals(value, FormExchange, StringComparison.OrdinalIgnoreCase))
                {
                    _exchange = FormExchange;
                }
                else if (string.Equals(value, JsonExchange, StringComparison.OrdinalIgnoreCase))
                {
                    _exchange = JsonExchange;
                }
                else
                {
                    LastError = $"Invalid code exchange format specified. Valid values are '{FormExchange}' and '{JsonExchange}'.";
                    throw new ArgumentException($"Invalid code exchange format specified. Valid values are '{FormExchange}' and '{JsonExchange}'.");
                }
            }
        }

        /// <summary>
        /// Gets the OpenID Connect identity token received. Only valid when the response type
        /// includes 'id_token'.
        /// </summary>
        public string IdToken
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets the last error message from the authentication. Only valid when the Authenticated
        /// property is false.
        /// </summary>
        public string LastError
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets or sets the OpenID Connection nonce value for the authentication.
        /// </summary>
        public string Nonce
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the redirect URI for the authentication.
        /// </summary>
        public string RedirectUri
        {
            get;
            set;
        }

        /// <summary>
        /// Gets the OAuth refresh token if available. Use this to re-authenticate using the
        /// Authenticate(string refreshToken) method.
        /// </summary>
        public string RefreshToken
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets the OAuth response from the authentication.
        /// </summary>
        public IDictionary<string, object> Response
        {
            get
            {
                return _response;
            }
        }

        /// <summary>
        /// Gets or sets the OAuth scopes for the request.
        /// </summary>
        /// <remarks>
        /// <para>
        /// Updated with the scopes granted when the token response includes them.
        /// </para>
        /// </remarks>
        public string Scope
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the state parameter for the authentication. This can be used to pass
        /// additional context through the OAuth workflow.
        /// </summary>
        public string State
        {
            get;
            set;
        }

        /// <summary>
        /// The OAuth token endpoint to use for the workflow.
        /// </summary>
        public string TokenEndpoint
        {
            get;
            set;
        }

        private string BuildRequest()
        {
            IEndpointBuilder builder = new EndpointBuilder(AuthorizationEndpoint);
            builder = builder.ResponseType(CodeName)
                .ClientId(ClientId)
                .RedirectUri(RedirectUri);

            // Optional parameters are added only when non-blank, so empty values never reach the
            // query string.
            if (false == string.IsNullOrWhiteSpace(Scope))
            {
                builder = builder.Scope(Scope);
            }

            if (false == string.IsNullOrWhiteSpace(State))
            {
                builder = builder.State(State);
            }

            if (false == string.IsNullOrWhiteSpace(Nonce))
            {
                builder = builder.Nonce(Nonce);
            }

            if (false == string.IsNullOrWhiteSpace(Audience))
            {
                builder = builder.Audience(Audience);
            }

            if (null != _pkce)
            {
                builder = builder.CodeChallengeMethod(_pkce.ChallengeType)
                    .CodeChallenge(_pkce.CodeChallenge);
            }

            // Extra parameters are appended after the standard ones.
            foreach (KeyValuePair<string, string> kvp in _extra)
            {
                builder = builder.Append(kvp.Key, kvp.Value);
            }

            return builder.ToString();
        }

        private T ExecuteTask<T>(Task<T> task)
        {
            if (null == task)
            {
                throw new ArgumentNullException("task");
            }

            // The request runs on the calling thread until complete, as the public Authenticate
            // methods are synchronous.
            task.WaitWithPumping();
            if (task.IsCanceled)
            {
                throw new OperationCanceledException();
            }
            // The AggregateException is unwrapped so the message describes the actual HTTP or JSON
            // failure.
            if (task.IsFaulted && (null != task.Exception))
            {
                throw (null != task.Exception.InnerException) ? task.Exception.InnerException : task.Exception;
            }
            return task.Result;
        }

        private async Task<Dictionary<string, object>> GetTokenResponse(TokenRequest request)
        {
            if (null == request)
            {
                throw new ArgumentNullException("request");
            }

            var content = SerializeRequest(request);

            using (var client = new HttpClient())
            {
                using (var response = await client.PostAsync(TokenEndpoint, content))
                {
                    // The body is read before the status check so it can serve as the error
                    // message.
                    var responseStr = await response.Content.ReadAsStringAsync();
                    if (false == response.IsSuccessStatusCode)
                    {
                        if (false == string.IsNullOrEmpty(responseStr))
                        {
                            throw new HttpRequestException(responseStr);
                        }
                        // This is reached only with an empty error body. It throws an
                        // HttpRequestException that carries the status code.
                        response.EnsureSuccessStatusCode();
                    }
                    // An empty success body deserializes to null, which LoadResponse ignores.
                    return JsonConvert.DeserializeObject<Dictionary<string, object>>(responseStr);
                }
            }
        }

        private void LoadResponse(Dictionary<string, object> value)
        {
            // With nothing to load, the tokens keep the empty values set by the Pre* step.
            if (null == value)
            {
                return;
            }

            foreach (KeyValuePair<string, object> kvp in value)
            {
                if (string.Equals(AccessTokenName, kvp.Key, StringComparison.OrdinalIgnoreCase))
                {
                    AccessToken = kvp.Value.ToString();
                }
                else if (string.Equals(RefreshTokenName, kvp.Key, StringComparison.OrdinalIgnoreCase))
                {
                    RefreshToken = kvp.Value.ToString();
                }
                else if (string.Equals(IdTokenName, kvp.Key, StringComparison.OrdinalIgnoreCase))
                {
                    IdToken = kvp.Value.ToString();
                }
                else if (string.Equals(ScopeName, kvp.Key, StringComparison.OrdinalIgnoreCase))
                {
                    // The granted scope replaces the requested one and is sent again on later
                    // refresh and client-credential calls.
                    Scope = kvp.Value.ToString();
                }
                else if (string.Equals(ExpiresInName, kvp.Key, StringComparison.OrdinalIgnoreCase)
                         && int.TryParse(kvp.Value.ToString(), out var seconds))
                {
                    AccessTokenExpires = DateTime.Now.AddSeconds(seconds);
                }

                // Every key, recognised or not, is copied into Response.
                _response.Add(kvp.Key, kvp.Value);
            }
        }

        private bool PreAuthenticate()
        {
            // The tokens are reset before validation so a failed attempt never exposes tokens from
            // an earlier success. Scope and AccessTokenExpires are not reset.
            Authenticated = false;
            AccessToken = string.Empty;
            IdToken = string.Empty;
            LastError = string.Empty;
            RefreshToken = string.Empty;

            try
            {
                _response.Clear();
                if (string.IsNullOrWhiteSpace(AuthorizationEndpoint))
                {
                    throw new ArgumentNullException("AuthorizationEndpoint");
                }
                if (string.IsNullOrWhiteSpace(TokenEndpoint))
                {
                    throw new ArgumentNullException("TokenEndpoint");
                }
                if (string.IsNullOrWhiteSpace(RedirectUri))
                {
                    throw new ArgumentNullException("RedirectUri");
                }
                if (string.IsNullOrWhiteSpace(ClientId))
                {
                    throw new ArgumentNullException("ClientId");
                }
            }
            catch (Exception e)
            {
                LastError = e.Message;
                return false;
            }
            return true;
        }

        private bool PreAuthenticateClient()
        {
            Authenticated = false;
            AccessToken = string.Empty;
            IdToken = string.Empty;
            LastError = string.Empty;
            RefreshToken = string.Empty;

            try
            {
                _response.Clear();
                if (string.IsNullOrWhiteSpace(TokenEndpoint))
                {
                    throw new ArgumentNullException("TokenEndpoint");
                }
                if (string.IsNullOrWhiteSpace(ClientId))
                {
                    throw new ArgumentNullException("ClientId");
                }
                if (string.IsNullOrWhiteSpace(ClientSecret))
                {
                    throw new ArgumentNullException("ClientSecret");
                }
            }
            catch (Exception e)
            {
                LastError = e.Message;
                return false;
            }
            return true;
        }

        private bool PreRefresh()
        {
            Authenticated = false;
            AccessToken = string.Empty;
            IdToken = string.Empty;
            LastError = string.Empty;
            RefreshToken = string.Empty;

            try
            {
                _response.Clear();
                if (string.IsNullOrWhiteSpace(TokenEndpoint))
                {
                    throw new ArgumentNullException("TokenEndpoint");
                }
                if (string.IsNullOrWhiteSpace(ClientId))
                {
                    throw new ArgumentNullException("ClientId");
                }
            }
            catch (Exception e)
            {
                LastError = e.Message;
                return false;
            }
            return true;
        }

        private HttpContent SerializeRequest(TokenRequest request)
        {
            if (null == request)
            {
                throw new ArgumentNullException("request");
            }

            // Both formats start from TokenRequest's JSON serialization, so form field names match
            // its JSON property names.
            var serialized = JsonConvert.SerializeObject(request);

            // The comparison ignores case, although the setter only ever stores the canonical
            // spelling.
            if (string.Equals(CodeExchangeFormat, JsonExchange, StringComparison.OrdinalIgnoreCase))
            {
                return new StringContent(serialized, Encoding.UTF8, "application/json");
            }

            // Conformant RFC 6749 form exchange.
            var dictionaryValue = JsonConvert.DeserializeObject<Dictionary<string, string>>(serialized);
            // The JSON is round-tripped into a string dictionary so each property becomes one form
            // field.
            var content = new List<KeyValuePair<string, string>>();
            foreach (var kvp in dictionaryValue)
            {
                content.Add(kvp);
            }
            return new FormUrlEncodedContent(content);
        }
    }
}

/*
 * Builds an OAuth-style endpoint URL from a base address, an optional path and query parameters
 * collected through chainable setters. Each named setter rejects null or whitespace,
 * percent-escapes its value and stores it in a private field, replacing any earlier value, while
 * Append records extra pairs as given. Nothing is assembled until ToString calls BuildEndpoint.
 * BuildEndpoint uses reflection over _properties to read each set field and its query-name
 * constant, then adds the Append pairs after them.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Text;
using Sage.WebAuthenticationBroker.Interfaces;

namespace Sage.WebAuthenticationBroker.Utility
{
    /// <summary>
    ///     Builds a formatted OAuth endpoint.
    /// </summary>
    public class EndpointBuilder : IEndpointBuilder
    {
        /// <summary>
        /// BuildEndpoint reads these by reflection with BindingFlags.Static and NonPublic, using
        /// the names recorded in _properties, so each must stay a private const of this class.
        /// </summary>
        private const string CodeChallengeMethodName = "code_challenge_method";
        private const string CodeChallengeName = "code_challenge";
        private const string ResponseTypeName = "response_type";
        private const string RedirectUriName = "redirect_uri";
        private const string ReturnToUriName = "returnTo";
        private const string AudienceName = "audience";
        private const string ClientIdName = "client_id";
        private const string NonceName = "nonce";
        private const string ScopeName = "scope";
        private const string StateName = "state";

        /// <summary>
        /// '?' opens the query once, '=' joins a name to its value and '&amp;' separates pairs. '/'
        /// is only used to join endpoint and path.
        /// </summary>
        private const char PathSeperator = '/';
        private const char QuerySeperator = '?';
        private const char ParamSeperator = '=';
        private const char ParamDelimiter = '&';

        /// <summary>
        /// Fixed at construction, and every built URL starts with it verbatim.
        /// </summary>
        private readonly string _endpoint;

        /// <summary>
        /// Each field holds an already-escaped value, or null until its setter runs. They are read
        /// by name through reflection, so they must stay private instance fields.
        /// </summary>
        private string _codeChallengeMethod;
        private string _codeChallenge;
        private string _responseType;
        private string _returnToUri;
        private string _redirectUri;
        private string _audience;
        private string _clientId;
        private string _nonce;
        private string _scope;
        private string _state;

        /// <summary>
        /// Writes '?' before the first emitted pair and '&amp;' before each later one, so with
        /// nothing set the result is just _endpoint. Example: endpoint "base/authorize" with
        /// Scope("openid profile") and ClientId("abc") gives
        /// "base/authorize?scope=openid%20profile&amp;client_id=abc".
        /// </summary>
        private string BuildEndpoint()
        {
            StringBuilder sb = new StringBuilder(_endpoint);
            // Both loops share these flags, so Append pairs continue the same query instead of
            // opening another '?'.
            bool hasQuery = false;
            bool delimiter = false;

            foreach (KeyValuePair<string, string> kvp in _properties)
            {
                // kvp.Key names the value field. An unset field gives null, which ?.ToString()
                // keeps, and the next check skips it.
                string val = this.GetType().GetField(kvp.Key, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.GetField).GetValue(this)?.ToString();

                if (string.IsNullOrWhiteSpace(val))
                {
                    continue;
                }

                // kvp.Value names the constant. Constants are static, so GetValue takes null. The
                // constant must exist as a private static field or GetField returns null and this
                // line throws.
                string name = this.GetType().GetField(kvp.Value, BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.GetField).GetValue(null).ToString();

                if (hasQuery == false)
                {
                    sb.Append(QuerySeperator);
                    hasQuery = true;
                }

                if (delimiter == true)
                {
                    sb.Append(ParamDelimiter);
                }

                sb.Append(name);
                sb.Append(ParamSeperator);
                sb.Append(val);
                delimiter = true;
            }

            // Extra pairs follow all standard ones and are written without escaping, so values
            // passed to Append must already be escaped. The whitespace check repeats Append's own
            // guard.
            if (_additional.Count > 0)
            {
                foreach (KeyValuePair<string, string> kvp in _additional)
                {
                    if (string.IsNullOrWhiteSpace(kvp.Value) == true)
                    {
                        continue;
                    }

                    if (hasQuery == false)
                    {
                        sb.Append(QuerySeperator);
                        hasQuery = true;
                    }

                    if (delimiter == true)
                    {
                        sb.Append(ParamDelimiter);
                    }

                    sb.Append(kvp.Key);
                    sb.Append(ParamSeperator);
                    sb.Append(kvp.Value);
                    delimiter = true;
                }
            }

            return sb.ToString();
        }

        /// <summary>
        /// Maps each value field's name to its query-key constant's name, and nameof keeps both in
        /// step with the declarations at compile time. A new parameter needs a field, a constant, a
        /// setter and an entry here, or it is never emitted.
        /// </summary>
        private readonly Dictionary<string, string> _properties = new Dictionary<string, string>
        {
            { nameof(_scope), nameof(ScopeName) },
            { nameof(_audience), nameof(AudienceName) },
            { nameof(_responseType), nameof(ResponseTypeName) },
            { nameof(_clientId), nameof(ClientIdName) },
            { nameof(_codeChallenge), nameof(CodeChallengeName) },
            { nameof(_codeChallengeMethod), nameof(CodeChallengeMethodName) },
            { nameof(_redirectUri), nameof(RedirectUriName) },
            { nameof(_returnToUri), nameof(ReturnToUriName) },
            { nameof(_nonce), nameof(NonceName) },
            { nameof(_state), nameof(StateName) },
        };

        /// <summary>
        /// Keyed by parameter name, so Dictionary.Add throws when the same name is appended twice.
        /// </summary>
        private readonly Dictionary<string, string> _additional = new Dictionary<string, string>();

        /// <summary>
        ///     Single parameter Constructor
        /// </summary>
        /// <param name="endpoint">OAuth endpoint without path</param>
        public EndpointBuilder(string endpoint)
        {
            if (string.IsNullOrWhiteSpace(endpoint))
            {
                throw new ArgumentNullException(nameof(endpoint));
            }

            // Kept as given, including any trailing slash.
            _endpoint = endpoint;
        }

        /// <summary>
        ///     Two parameter Constructor
        /// </summary>
        /// <param name="endpoint">OAuth endpoint without path</param>
        /// <param name="path">OAuth path</param>
        public EndpointBuilder(string endpoint, string path)
        {
            if (string.IsNullOrWhiteSpace(endpoint))
            {
                throw new ArgumentNullException(nameof(endpoint));
            }

            if (string.IsNullOrWhiteSpace(path))
            {
                throw new ArgumentNullException(nameof(path));
            }

            // Trims every trailing '/' from the endpoint and every leading '/' from the path so
            // exactly one joins them: "base//" and "/authorize" give "base/authorize".
            _endpoint = $"{endpoint.TrimEnd(PathSeperator)}{PathSeperator}{path.TrimStart(PathSeperator)}";
        }

        /// <summary>
        ///     Append a custom name/value pair to the built endpoint
        /// </summary>
        /// <param name="name">Name for the name/value pair</param>
        /// <param name="value">Value for the name/value pair</param>
        /// <returns>IEndpointBuilder instance</returns>
        public IEndpointBuilder Append(string name, string value)
        {
            if (String.IsNullOrWhiteSpace(name))
            {
                throw new ArgumentNullException(nameof(name));
            }

            if (String.IsNullOrWhiteSpace(value))
            {
                throw new ArgumentNullException(nameof(value));
            }

            // Unlike the named setters, this neither escapes nor replaces. Names are not compared
            // with the standard ones, so appending "scope" while Scope is set puts scope in the
            // query twice.
            _additional.Add(name, value);

            return this;
        }

        /// <summary>
        ///     Overrides the StateName property
        /// </summary>
        /// <param name="state">New StateName value</param>
        /// <returns>IEndpointBuilder instance</returns>
        public IEndpointBuilder State(string state)
        {
            // State, Scope, Audience and Nonce report the query key, such as "state", as the
            // exception's parameter name, while the other setters report the C# parameter name.
            if (string.IsNullOrWhiteSpace(state))
            {
                throw new ArgumentNullException(StateName);
            }

            // Escaping at set time lets BuildEndpoint append stored values directly, so "a b&c" is
            // stored as "a%20b%26c". A later call replaces the value.
            _state = Uri.EscapeDataString(state);

            return this;
        }

        /// <summary>
        ///     Overrides the ScopeName property
        /// </summary>
        /// <param name="scope">New ScopeName value</param>
        /// <returns>IEndpointBuilder instance</returns>
        public IEndpointBuilder Scope(string scope)
        {
            if (string.IsNullOrWhiteSpace(scope))
            {
                throw new ArgumentNullException(ScopeName);
            }

            _scope = Uri.EscapeDataString(scope);

            return this;
        }

        /// <summary>
        ///     Overrides the AudienceName property
        /// </summary>
        /// <param name="audience">New AudienceName value</param>
        /// <returns>IEndpointBuilder instance</returns>
        public IEndpointBuilder Audience(string audience)
        {
            if (string.IsNullOrWhiteSpace(audience))
            {
                throw new ArgumentNullException(AudienceName);
            }

            _audience = Uri.EscapeDataString(audience);

            return this;
        }

        /// <summary>
        ///     Overrides the ResponseTypeName property
        /// </summary>
        /// <param name="responseType">New ResponseTypeName value</param>
        /// <returns>IEndpointBuilder instance</returns>
        public IEndpointBuilder ResponseType(string responseType)
        {
            if (string.IsNullOrWhiteSpace(responseType))
            {
                throw new ArgumentNullException(nameof(responseType));
            }

            _responseType = Uri.EscapeDataString(responseType);

            return this;
        }

        /// <summary>
        ///     Overrides the ClientIdName property
        /// </summary>
        /// <param name="clientId">New ClientIdName value</param>
        /// <returns>IEndpointBuilder instance</returns>
        public IEndpointBuilder ClientId(string clientId)
        {
            if (string.IsNullOrWhiteSpace(clientId))
            {
                throw new ArgumentNullException(nameof(clientId));
            }

            _clientId = Uri.EscapeDataString(clientId);

            return this;
        }

        /// <summary>
        ///     Overrides the CodeChallengeName property
        /// </summary>
        /// <param name="codeChallenge">New CodeChallengeName value</param>
        /// <returns>IEndpointBuilder instance</returns>
        public IEndpointBuilder CodeChallenge(string codeChallenge)
        {
            if (string.IsNullOrWhiteSpace(codeChallenge))
            {
                throw new ArgumentNullException(nameof(codeChallenge));
            }

            _codeChallenge = Uri.EscapeDataString(codeChallenge);

            return this;
        }

        /// <summary>
        ///     Overrides the CodeChallengeMethodName property
        /// </summary>
        /// <param name="codeChallengeMethod">New CodeChallengeMethodName value</param>
        /// <returns>IEndpointBuilder instance</returns>
        public IEndpointBuilder CodeChallengeMethod(string codeChallengeMethod)
        {
            if (string.IsNullOrWhiteSpace(codeChallengeMethod))
            {
                throw new ArgumentNullException(nameof(codeChallengeMethod));
            }

            _codeChallengeMethod = Uri.EscapeDataString(codeChallengeMethod);

            return this;
        }

        /// <summary>
        ///     Overrides the RedirectUriName property
        /// </summary>
        /// <param name="redirectUri">New RedirectUriName value</param>
        /// <returns>IEndpointBuilder instance</returns>
        public IEndpointBuilder RedirectUri(string redirectUri)
        {
            if (string.IsNullOrWhiteSpace(redirectUri))
            {
                throw new ArgumentNullException(nameof(redirectUri));
            }

            // The URI is escaped whole, so its ':' and '/' become %3A and %2F and it travels as a
            // single query value.
            _redirectUri = Uri.EscapeDataString(redirectUri);

            return this;
        }

        /// <summary>
        ///     Overrides the ReturnToUriName property
        /// </summary>
        /// <param name="returnToUri">New ReturnToUriName value</param>
        /// <returns>IEndpointBuilder instance</returns>
        public IEndpointBuilder ReturnToUri(string returnToUri)
        {
            if (string.IsNullOrWhiteSpace(returnToUri))
            {
                throw new ArgumentNullException(nameof(returnToUri));
            }

            _returnToUri = Uri.EscapeDataString(returnToUri);

            return this;
        }

        /// <summary>
        ///     Overrides the NonceName property
        /// </summary>
        /// <param name="nonce">New NonceName value</param>
        /// <returns>IEndpointBuilder instance</returns>
        public IEndpointBuilder Nonce(string nonce)
        {
            if (string.IsNullOrWhiteSpace(nonce))
            {
                throw new ArgumentNullException(NonceName);
            }

            _nonce = Uri.EscapeDataString(nonce);

            return this;
        }

        /// <summary>
        ///     Returns builds the endpoint string
        /// </summary>
        /// <returns>string</returns>
        public override string ToString()
        {
            // Rebuilds from the current fields on every call, so further setter calls change later
            // results.
            return BuildEndpoint();
        }
    }
}

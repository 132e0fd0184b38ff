using Newtonsoft.Json;

namespace Sage.WebAuthenticationBroker.Models
{
    /// <summary>
    ///     Token request model
    /// </summary>
    [JsonObject(ItemNullValueHandling = NullValueHandling.Ignore)]
    public class TokenRequest
    {
        /// <summary>
        ///     Gets or sets the grant_type for the request
        /// </summary>
        [JsonProperty("grant_type")]
        public string GrantType { get; set; }

        /// <summary>
        ///     Gets or sets the client_id for the request
        /// </summary>
        [JsonProperty("client_id")]
        public string ClientId { get; set; }

        /// <summary>
        ///     Gets or sets the client_secret for the request
        /// </summary>
        [JsonProperty("client_secret")]
        public string ClientSecret { get; set; }

        /// <summary>
        ///     Gets or sets the code_verifier for the request
        /// </summary>
        [JsonProperty("code_verifier")]
        public string CodeVerifier { get; set; }

        /// <summary>
        ///     Gets or sets the audience for the request
        /// </summary>
        [JsonProperty("audience")]
        public string Audience { get; set; }

        /// <summary>
        ///     Gets or sets the code for the request
        /// </summary>
        [JsonProperty("code")]
        public string AuthorizationCode { get; set; }

        /// <summary>
        ///     Gets or sets the redirect_uri for the request
        /// </summary>
        [JsonProperty("redirect_uri")]
        public string RedirectUri { get; set; }

        /// <summary>
        ///     Gets or sets the refresh_token for the request
        /// </summary>
        [JsonProperty("refresh_token")]
        public string RefreshToken { get; set; }

        /// <summary>
        ///     Gets or sets the scope for the request
        /// </summary>
        [JsonProperty("scope")]
        public string Scope { get; set; }
    }
}

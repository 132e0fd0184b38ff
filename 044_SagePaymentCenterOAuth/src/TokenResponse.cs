/*
 * Maps the JSON body of the tokens endpoint; Client.GetTokens uses only AccessToken and
 * RefreshToken.
 */
using Newtonsoft.Json;

namespace Sage.PaymentCenter.OAuth
{
    internal class TokenResponse
    {
        [JsonProperty(PropertyName = "access_token")]
        public string AccessToken { get; set; }

        /// <summary>
        /// Left at the default 0 when the reply has no such field.
        /// </summary>
        [JsonProperty(PropertyName = "expires_in")]
        public int ExpiresIn { get; set; }

        [JsonProperty(PropertyName = "refresh_token")]
        public string RefreshToken { get; set; }

        [JsonProperty(PropertyName = "token_type")]
        public string TokenType { get; set; }

        [JsonProperty(PropertyName = "scope")]
        public string Scope { get; set; }
    }
}

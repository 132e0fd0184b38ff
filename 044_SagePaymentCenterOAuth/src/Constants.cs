/*
 * Holds the shared settings for the OAuth client: default window size and color, the registry path
 * for browser emulation, endpoint addresses, and the form and query keys used to build requests
 * and read redirects.
 */
using System.Drawing;

namespace Sage.PaymentCenter.OAuth
{
    internal class Constants
    {
        public const int ClientWidth = 560;
        public const int ClientHeight = 640;

        /// <summary>
        /// Static rather than const because Color is a struct, which cannot be a C# constant.
        /// </summary>
        public static Color ClientColor = Color.Black;

        public const string EmulationKey = @"Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION";

        public static string BaseUrl = "https://www.paygate.example";
        public const string TokensPath = "/webservices/oauth/tokens";
        public static string AuthorizeUrl = "https://www.paygate.example/webservices/oauth/authorize";
        /// <summary>
        /// Filled with the navigation status code, e.g. 404 gives "Unable to authenticate, HTTP
        /// status code 404."
        /// </summary>
        public const string NavError = "Unable to authenticate, HTTP status code {0}.";
        /// <summary>
        /// Used in the HMAC signature string in Client.GetTokens; it must equal BaseUrl joined with
        /// TokensPath, because the request is sent there.
        /// </summary>
        public static string TokensUrl = "https://www.paygate.example/webservices/oauth/tokens";

        public const string PostVerb = "POST";
        public const string FormMediaType = "application/x-www-form-urlencoded";
        public const string NonceHeader = "Nonce";
        public const string HmacHeader = "HMAC";

        public const string ClientIdKey = "client_id";
        public const string MerchantIdKey = "m_id";
        public const string ResponseTypeKey = "response_type";
        public const string RedirectUriKey = "redirect_uri";
        public const string ScopeKey = "scope";
        public const string StateKey = "state";
        public const string RefreshTokenKey = "refresh_token";
        public const string GrantTypeKey = "grant_type";
        public const string ErrorKey = "error";
        public const string ErrorDescriptionKey = "error_description";

        /// <summary>
        /// Serves both as the response_type value in the authorize URL and as the query and form
        /// key for the returned code.
        /// </summary>
        public const string CodeValue = "code";
        public const string ScopeValue = "paymentcenter-dashboard";
        public const string StateValue = "login";

        public const string GrantAuthorizationValue = "authorization_code";
        public const string GrantRefreshValue = "refresh_token";
    }
}

using System;
using System.Collections.Generic;

namespace Sage.WebAuthenticationBroker.Interfaces
{
    /// <summary>
    /// Contract for one OAuth sign-in. The endpoints, client id and secret, redirect URI, scope,
    /// audience, state, nonce and PKCE settings are set before calling Authenticate or
    /// AuthenticateClient. AccessToken, AccessTokenExpires, RefreshToken, Response, Authenticated
    /// and LastError are read afterwards. Authenticate(refreshToken) takes a refresh token from an
    /// earlier sign-in. Pairs added with AddExtra are extra query parameters for the authorization
    /// endpoint, and ClearExtra removes them before the next attempt.
    /// </summary>
    public interface IAuthContext
    {
        /// <summary>
        ///     Gets the access token retrieved when Authenticate succeeds
        /// </summary>
        string AccessToken { get; }

        /// <summary>
        ///     Gets the calculated lifetime of the access token retrieved when Authenticate succeeds
        /// </summary>
        DateTime AccessTokenExpires { get; }

        /// <summary>
        ///     Gets or sets the endpoint to display for the user to authenticate
        /// </summary>
        string AuthorizationEndpoint { get; set; }

        /// <summary>
        ///     Gets or sets the audience for the authentication
        /// </summary>
        string Audience { get; set; }

        /// <summary>
        ///     Gets the authentication state. True if the user has is authenticated, false otherwise
        /// </summary>
        bool Authenticated { get; }

        /// <summary>
        ///     Gets or sets the client identifier retrieved after registering the OAuth client app
        /// </summary>
        string ClientId { get; set; }

        /// <summary>
        ///     Gets or sets the client secret retrieved after registering the OAuth client app
        /// </summary>
        string ClientSecret { get; set; }

        /// <summary>
        ///     Gets or sets the proof key code exchange
        /// </summary>
        string CodeChallenge { get; set; }

        /// <summary>
        ///     Gets or sets the format the code_verifier is hashed for the PKCE challenge
        /// </summary>
        string CodeExchangeFormat { get; set; }

        /// <summary>
        ///     Gets the text of the last error encountered during the authentication
        /// </summary>
        string LastError { get; }

        /// <summary>
        ///     Gets or sets the nonce
        /// </summary>
        string Nonce { get; set; }

        /// <summary>
        ///     Redirect URI using the `launch://` scheme configured at build-time
        /// </summary>
        string RedirectUri { get; set; }

        /// <summary>
        ///     Gets the refresh token retrieved during authentication
        /// </summary>
        string RefreshToken { get; }

        /// <summary>
        ///     Gets the response parameters returned in a successful authentication
        /// </summary>
        IDictionary<string, object> Response { get; }

        /// <summary>
        ///     Gets or sets the scope for the authentication request
        /// </summary>
        string Scope { get; set; }

        /// <summary>
        ///     Gets or sets the opaque value to maintain state between the client and the authentication server
        /// </summary>
        string State { get; set; }

        /// <summary>
        ///     Gets or sets the token endpoint to exchange the authorization code for tokens
        /// </summary>
        string TokenEndpoint { get; set; }

        /// <summary>
        ///     Authenticates a user with built-in browser
        /// </summary>
        /// <returns></returns>
        bool Authenticate();

        /// <summary>
        ///     Authenticates a user with built-in browser
        /// </summary>
        /// <param name="refreshToken"></param>
        /// <returns></returns>
        bool Authenticate(string refreshToken);

        /// <summary>
        ///     Authenticates the client with built-in browser
        /// </summary>
        /// <returns></returns>
        bool AuthenticateClient();

        /// <summary>
        ///     Adds an additional name/value pair to the authentication endpoint
        /// </summary>
        /// <param name="name">Parameter name</param>
        /// <param name="value">Parameter value</param>
        void AddExtra(string name, string value);

        /// <summary>
        ///     Clears any additional parameters for the next authentication attempt
        /// </summary>
        void ClearExtra();
    }
}

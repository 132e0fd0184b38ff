namespace Sage.WebAuthenticationBroker.Interfaces
{
    /// <summary>
    ///     An EndpointBuilder interface that is used to constructure a complete endpoint for the WebAuthenticationBroker.
    /// </summary>
    public interface IEndpointBuilder
    {
        /// <summary>
        ///     Appends an additional parameter to the endpoint.
        /// </summary>
        /// <param name="name">Parameter name</param>
        /// <param name="value">Parameter Value</param>
        IEndpointBuilder Append(string name, string value);

        /// <summary>
        ///     Sets the state value for the query string
        /// </summary>
        /// <param name="state">State value</param>
        IEndpointBuilder State(string state);

        /// <summary>
        ///     Sets the scope value for the query string
        /// </summary>
        /// <param name="scope">Scope value</param>
        IEndpointBuilder Scope(string scope);

        /// <summary>
        ///     Sets the audience value for the query string
        /// </summary>
        /// <param name="audience">Audience value</param>
        IEndpointBuilder Audience(string audience);

        /// <summary>
        ///     Sets the response type for the query string
        /// </summary>
        /// <param name="responseType">Response Type</param>
        IEndpointBuilder ResponseType(string responseType);

        /// <summary>
        ///     Sets the client id for the query string
        /// </summary>
        /// <param name="clientId">Client Id</param>
        IEndpointBuilder ClientId(string clientId);

        /// <summary>
        ///     Sets the code challenge for the query string
        /// </summary>
        /// <param name="codeChallenge">Code Challenge</param>
        IEndpointBuilder CodeChallenge(string codeChallenge);

        /// <summary>
        ///     Sets the code challenge method for the query string
        /// </summary>
        /// <param name="codeChallengeMethod">Code challenge method</param>
        IEndpointBuilder CodeChallengeMethod(string codeChallengeMethod);

        /// <summary>
        ///     Sets the redirect url for the query string
        /// </summary>
        /// <param name="redirectUri">Redirect URL</param>
        IEndpointBuilder RedirectUri(string redirectUri);

        /// <summary>
        ///     Sets the return to url for the query string
        /// </summary>
        /// <param name="returnToUri">Return to URL</param>
        IEndpointBuilder ReturnToUri(string returnToUri);

        /// <summary>
        ///     Sets the nonce value for the query string
        /// </summary>
        /// <param name="nonce">Nonce</param>
        IEndpointBuilder Nonce(string nonce);
    }
}

namespace Sage.WebAuthenticationBroker.Interfaces
{
    /// <summary>
    /// Pairs a verifier with the challenge derived from it. The challenge and ChallengeType go in
    /// the authorization URL, and the verifier is what TokenRequest.CodeVerifier carries.
    /// </summary>
    internal interface IPkceCode
    {
        /// <summary>
        ///     Gets the pkce type
        /// </summary>
        PkceCodeType CodeType { get; }

        /// <summary>
        ///     Gets the code verifier
        /// </summary>
        string CodeVerifier { get; }

        /// <summary>
        ///     Gets the code challenge based on the type of pkce code created
        /// </summary>
        string CodeChallenge { get; }

        /// <summary>
        ///     Gets a string representation of the code type, to be used in urls
        /// </summary>
        string ChallengeType { get; }
    }
}

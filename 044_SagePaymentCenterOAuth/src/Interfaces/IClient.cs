namespace Sage.PaymentCenter.OAuth.Interfaces
{
    /// <summary>
    /// OAuth login of the payment portal.
    /// </summary>
    public interface IClient
    {
        /// <summary>
        /// Renews the tokens from a stored, encrypted refresh token; falls back to the login window.
        /// </summary>
        IAuthorizeResult Authorize(string merchantId, string refreshToken, string refreshKey);

        /// <summary>
        /// Shows the login window and exchanges its code for tokens.
        /// </summary>
        IAuthorizeResult Authorize(string merchantId);

        string GetAuthorizationUrl();

        string RedirectUrl { get; }
    }
}

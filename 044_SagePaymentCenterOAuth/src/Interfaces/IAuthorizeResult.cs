namespace Sage.PaymentCenter.OAuth.Interfaces
{
    /// <summary>
    /// Tokens of a login: the access token, and the refresh token encrypted with the salt kept in
    /// RefreshTokenKey.
    /// </summary>
    public interface IAuthorizeResult
    {
        string AccessToken { get; }
        string RefreshToken { get; }
        string RefreshTokenKey { get; }
    }
}

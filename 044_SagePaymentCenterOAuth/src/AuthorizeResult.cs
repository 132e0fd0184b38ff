/*
 * Holds a token pair for the caller; RefreshToken is encrypted and RefreshTokenKey holds its salt.
 */
using Sage.PaymentCenter.OAuth.Interfaces;

namespace Sage.PaymentCenter.OAuth
{
    public class AuthorizeResult : IAuthorizeResult
    {
        public string AccessToken { get; set; }
        public string RefreshToken { get; set; }
        public string RefreshTokenKey { get; set; }
    }
}

namespace Sage.WebAuthenticationBroker.Interfaces
{
    /// <summary>
    ///     PkceCodeType values
    /// </summary>
    public enum PkceCodeType
    {
        /// <summary>
        ///     Plain type PKCE code
        /// </summary>
        Plain = 0,

        /// <summary>
        ///     S256 type PKCE code
        /// </summary>
        S256 = 1,
    }
}

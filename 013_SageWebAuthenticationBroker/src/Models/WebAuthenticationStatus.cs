namespace Sage.WebAuthenticationBroker.Models
{
    /// <summary>
    /// Indicates the status of a web authentication operation.
    /// </summary>
    public enum WebAuthenticationStatus
    {
        /// <summary>
        /// The user has successfully authenticated using the 
        /// <see cref="AuthenticationBroker"/> object, and responded to 
        /// the service with valid credentials. The <see cref="WebAuthenticationResult"/> 
        /// object that is returned by the 
        /// <see cref="WebAuthenticationBroker"/> contains the authentication token in the 
        /// <see cref="WebAuthenticationResult.ResponseData"/> property.
        /// </summary>
        Success = 0,

        /// <summary>
        /// The user canceled authentication. This occurs when the user 
        /// closes the authentication form. The returned 
        /// <see cref="WebAuthenticationResult"/> will contain a 
        /// <see cref="WebAuthenticationResult.ResponseErrorDetail"/> value of zero, 
        /// and an empty
        /// <see cref="WebAuthenticationResult.ResponseData"/> value.
        /// </summary>
        UserCancel = 1,

        /// <summary>
        /// The login attempt failed. In this case, the
        /// <see cref="WebAuthenticationResult.ResponseErrorDetail"/> property of the 
        /// <see cref="WebAuthenticationResult"/> object returned by the 
        /// <see cref="AuthenticationBroker"/> object contains the HRESULT value 
        /// of the error that occurred. This value is identical to the 
        /// HTTP status code of the operation. 
        /// </summary>
        ErrorHttp = 2,

        /// <summary>
        /// The login attempt failed. In this case, the
        /// <see cref="WebAuthenticationResult.ResponseErrorDetail"/> property of the 
        /// <see cref="WebAuthenticationResult"/> object returned by the 
        /// <see cref="AuthenticationBroker"/> may contain additional information
        /// about the error that occurred.
        /// </summary>
        Error = 3
    }
}

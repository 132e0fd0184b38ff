// Ignore Spelling: parms dict ntv

using System;
using System.Collections.Specialized;
using System.Linq;
using System.Web;

namespace Sage.WebAuthenticationBroker.Models
{
    /// <summary>
    /// Represents the results of an authentication operation.
    /// </summary>
    public class WebAuthenticationResult
    {
        /// <summary>
        ///     OAuth error parameter
        /// </summary>
        private const string ErrorParam = "error";

        /// <summary>
        ///     URL separator
        /// </summary>
        private const char QueryChar = '?';

        /// <summary>
        /// Initializes a new instance of the <see cref="WebAuthenticationResult"/> class.
        /// </summary>
        public WebAuthenticationResult()
        {
            // A result made with no arguments means a cancel: empty data, error 0 and status
            // UserCancel.
            ResponseData = String.Empty;
            ResponseErrorDetail = 0;
            ResponseStatus = WebAuthenticationStatus.UserCancel;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="WebAuthenticationResult"/> class, 
        /// with data, an error value, and a specific status.
        /// </summary>
        /// <param name="data">The string value to receive from a web
        /// authentication operation.</param>
        /// <param name="error">0 if there is no error; otherwise, the error value
        /// you want to specify.</param>
        /// <param name="status">A value of the <see cref="WebAuthenticationStatus"/>
        /// enumeration, representing the status of the web authentication operation.</param>
        public WebAuthenticationResult(string data, Int32 error,
            WebAuthenticationStatus status)
        {
            ResponseData = data;
            ResponseErrorDetail = error;
            ResponseStatus = status;

            // An "error" parameter in the data overrides the status passed in, even Success.
            CheckForErrors();
        }

        /// <summary>
        /// Checks to see if the response is indicating an error occurred.
        /// </summary>
        private void CheckForErrors()
        {
            if (String.IsNullOrEmpty(ResponseData)) { return; }

            NameValueCollection parms = ParseResponse();

            // Only the key's presence matters, so "error=" with an empty value still sets Error.
            // LINQ Contains compares ordinally, so case matters.
            if (parms.AllKeys.Contains(ErrorParam) == true)
            {
                ResponseStatus = WebAuthenticationStatus.Error;
            }
        }

        /// <summary>
        /// Parses server response into a dictionary like object.
        /// </summary>
        /// <returns></returns>
        public NameValueCollection ParseResponse()
        {
            if (String.IsNullOrEmpty(ResponseData)) { return new NameValueCollection(); }

            int startIdx = ResponseData.IndexOf(QueryChar);

            if (startIdx >= 0)
            {
                // ParseQueryString URL-decodes both names and values.
                return HttpUtility.ParseQueryString(ResponseData.Substring(startIdx + 1));
            }

            // With no '?' the result is an empty collection, never null.
            return new NameValueCollection();
        }

        /// <summary>
        /// Determines if the authentication is in a
        /// <see cref="WebAuthenticationStatus.Success"/>
        /// status.
        /// </summary>
        /// <returns>A boolean value indicating a status of
        /// <see cref="WebAuthenticationStatus.Success"/></returns>
        public bool IsSuccess()
        {
            return ResponseStatus == WebAuthenticationStatus.Success;
        }

        /// <summary>
        /// Gets the data returned from the web authentication operation.
        /// </summary>
        public string ResponseData { get; private set; }

        /// <summary>
        /// Gets the 32-bit unsigned integer encoded (HRESULT) result value.
        /// </summary>
        public Int32 ResponseErrorDetail { get; private set; }

        /// <summary>
        /// Gets a value of the <see cref="WebAuthenticationStatus"/> enumeration, 
        /// which indicates the status of a web authentication operation.
        /// </summary>
        public WebAuthenticationStatus ResponseStatus { get; private set; }
    }
}

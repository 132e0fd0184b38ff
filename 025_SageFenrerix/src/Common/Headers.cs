namespace Sage.Fenrerix.Common
{
    /// <summary>
    /// Depicts authentication headers to be passed to specific endpoints.
    /// </summary>
    public static class Headers
    {
        /// <summary>
        /// Required in every request, sent as a header element.
        /// </summary>
        public const string DeveloperId = "developer-id";

        /// <summary>
        /// Only used in quickinvoices AFTER a user has been created, 
        /// sending this with the providerId of the user's login will log the request in as that user.
        /// </summary>
        /// <remarks>
        /// This authentication step is only needed when using the quickinvoices post route.
        /// </remarks>
        public const string UserId = "user-id";

        /// <summary>
        /// This value is produced after a call to the generate api key endpoint 
        /// has been made using the login request returned from a user creation.  
        /// The value is a shortened hash of the json of that login response, 
        /// and will limit the consuming app to the user created only.
        /// 
        /// THIS POPULATES BOTH HASH AND KEY
        /// </summary>
        /// <remarks>
        /// If the value passed points to a hashed api key, the full api key value will be populated in the rest response.
        /// </remarks>
        public const string UserApiKey = "user-api-key";
    }
}

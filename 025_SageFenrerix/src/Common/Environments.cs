namespace Sage.Fenrerix.Common
{
    /// <summary>
    /// Enumerates the various endpoints for the API
    /// </summary>
    public enum Environments
    {
        /// <summary>
        /// The production API.
        /// </summary>
        Production,

        /// <summary>
        /// The sandbox API.
        /// </summary>
        Sandbox
    }
}

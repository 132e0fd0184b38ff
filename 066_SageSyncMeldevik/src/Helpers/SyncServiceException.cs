/*
 * Signals a failed call to a named service provider, building the message from the service name
 * and keeping any inner exception as the cause.
 */
using System;

namespace Sage.Sync.Meldevik.Helpers
{
    /// <summary>
    /// Base Exception
    /// </summary>
    public class SyncServiceException : Exception
    {
        #region constructors

        /// <summary>
        /// Constructor
        /// </summary>
        public SyncServiceException(
            string serviceName) :
            this(serviceName, null)
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public SyncServiceException(
            string serviceName,
            Exception innerException) :
            base(String.Concat("Failure calling service provider (" , serviceName , ")"), innerException)
        {
            // Keeps the raw name under the ServiceName key so handlers can read it without parsing
            // the message text.
            Data.Add("ServiceName", serviceName);
        }
        #endregion
    }
}

using System;
using System.Runtime.InteropServices;

namespace Sage.PEP.Client
{
    /// <summary>
    /// Member order sets the numeric values COM callers see, and it matches the web service enum of
    /// the same names, so reorder neither one alone.
    /// </summary>
    [ComVisible(true)]
    [Guid("F02CCC57-8A2D-4b44-8050-0F853FEC7452")]
    public enum UploadResponse
    {
        /// <summary>
        /// Normal operation, the data has been logged.
        /// </summary>
        UPLOAD_OK,
        /// <summary>
        /// Uploaded data is not properly formatted.
        /// </summary>
        UPLOAD_INVALID_FORMAT,
        /// <summary>
        /// App is not in the database ( wrong noun pair ). Disable logging and do not upload anything. 
        /// </summary>
        UPLOAD_INVALID_APP,
        UPLOAD_DATABASE_ERROR,
        /// <summary>
        /// Uploading is being turned off for the given app.
        /// </summary>
        UPLOAD_STOP_APP,
        UPLOAD_GLOBAL_SHUTDOWN
    }
}

using System;
using System.Xml.Serialization;
using System.CodeDom.Compiler;

namespace Sage.PEP.Client.PEPWebService
{
    [GeneratedCodeAttribute("System.Xml", "2.0.50727.3082")]
    [XmlTypeAttribute(Namespace = "http://na.pep.services.sage.com/")]
    [SerializableAttribute()]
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
        /// App is not in the database ( wrong noun pair ). Disable logging and do not upload anything. Internal error too.
        /// </summary>
        UPLOAD_INVALID_APP,
        UPLOAD_DATABASE_ERROR,
        /// <summary>
        /// The PEP is shutting down the data center. Turn off uploading to a given PEP. 
        /// </summary>
        UPLOAD_STOP_APP,
        UPLOAD_GLOBAL_SHUTDOWN
    }   
}

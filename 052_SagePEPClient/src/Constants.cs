using Microsoft.Win32;
using log4net;

namespace Sage.PEP.Client
{
    /// <summary>
    /// PEP Client Interop constants
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public class Constants
    {
        /// <summary>
        /// PEPClient COM GUID
        /// </summary>
        public const string IPEPClient_GUID = "7BC529B5-7172-4c07-AEB4-0D8B77EAB761";

        /// <summary>
        /// PEPClient COM GUID
        /// </summary>
        public const string PEPClient_GUID = "40B7F11B-13D3-4bcc-8153-27091FE554A4";

        /// <summary>
        /// UploadResponse GUID
        /// </summary>
        public const string UploadResponse_GUID = "F02CCC57-8A2D-4b44-8050-0F853FEC7452";

        /// <summary>
        /// PEPCOMErrorCode GUID
        /// </summary>
        public const string PEPCOMErrorCode_GUID = "E87FC546-D610-4370-B011-7712CAA8CFA7";

        /// <summary>
        /// PEP Client ProgId
        /// </summary>
        public const string PEPClient_PROGID = "Sage.PEP.Client.PEPClient";
    }
}

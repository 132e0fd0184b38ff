/*
 * Abstract base of the client's exceptions, pairing each failure type with a numeric ErrorCode.
 * Subclasses assign ErrorCode from the static ERRORCODE_ fields in every constructor.
 * SLSResource.TranslateSoapException chooses the subclass from the service's message text.
 */
using System;
using System.Runtime.Serialization;

namespace PelvaNia.CE.SLS.Client.Exceptions
{
    [Serializable]
    public abstract class SLSException : Exception
    {
        /// <summary>
        /// Codes are read by subclasses when they are constructed. ERRORCODE_NO_ERROR matches the
        /// int default that ErrorCode holds before a subclass sets it.
        /// </summary>
        public static int ERRORCODE_NO_ERROR = 0;
        public static int ERRORCODE_INVALID_PARAMETERS_EXCEPTION = 400;
        public static int ERRORCODE_CLIENT_CERTIFICATE_EXCEPTION = 401;
        public static int ERRORCODE_VERIFICATION_MISMATCH_EXCEPTION = 404;
        public static int ERRORCODE_UNKNOWN_SOURCEID_EXCEPTION = 407;
        public static int ERRORCODE_UNKNOWN_SOURCEVERSION_EXCEPTION = 408;
        public static int ERRORCODE_INDIRECT_SERIALNUMBER_EXCEPTION = 415;
        public static int ERRORCODE_CUSTOMER_ACCOUNT_LOCKED_EXCEPTION = 423;
        public static int ERRORCODE_GENERAL_EXCEPTION = 500;
        public static int ERRORCODE_UNKNOWN_SESSIONID_MESSAGE_EXCEPTION = 501;
        public static int ERRORCODE_UNKNOWN_SESSIONID_EXCEPTION = 502;
        public static int ERRORCODE_MAINTENANCE_FAULT_EXCEPTION = 503;
        //Communication Protocol Error Codes
        public static int ERRORCODE_COMMPROTOCOL_FAULT_EXCEPTION = 525;

        /// <summary>
        /// The setter is protected, so only subclasses assign the code; callers can branch on it
        /// instead of on the exception type.
        /// </summary>
        public int ErrorCode { get; protected set; }

        /// <summary>
        /// Every constructor is internal, so only this assembly can derive from the class.
        /// </summary>
        internal SLSException()
        {
        }

        internal SLSException(string message)
            : base(message)
        {
        }

        internal SLSException(string message, Exception inner)
            : base(message, inner)
        {
        }

        internal SLSException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}

/*
 * Exception type with ErrorCode ERRORCODE_UNKNOWN_SESSIONID_MESSAGE_EXCEPTION (501), returned by
 * TranslateSoapException when the service's message contains "Unknown session ID".
 * SLSLicenseInfringement.Notify throws the separate UnknownSessionIDException itself when no
 * session Id is present.
 */
using System;
using System.Runtime.Serialization;

namespace PelvaNia.CE.SLS.Client.Exceptions
{
    [Serializable]
    public sealed class UnknownSessionIDMessageException : SLSException
    {
        private void SetExceptionErrorCode()
        {
            this.ErrorCode = SLSException.ERRORCODE_UNKNOWN_SESSIONID_MESSAGE_EXCEPTION;
        }

        //Constructors
        //============
        public UnknownSessionIDMessageException()
        {
            SetExceptionErrorCode();
        }

        internal UnknownSessionIDMessageException(string message)
            : base(message)
        {
            SetExceptionErrorCode();
        }

        internal UnknownSessionIDMessageException(string message, Exception inner)
            : base(message, inner)
        {
            SetExceptionErrorCode();
        }

        /// <summary>
        /// ErrorCode is reapplied after deserialization, so it is always 501.
        /// </summary>
        internal UnknownSessionIDMessageException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            SetExceptionErrorCode();
        }
    }
}

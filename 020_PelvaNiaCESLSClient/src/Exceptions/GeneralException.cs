/*
 * Catch-all exception type with ErrorCode ERRORCODE_GENERAL_EXCEPTION (500).
 * TranslateSoapException returns it for "400: Bad Request" (with a prefixed explanation), for
 * "General fault", and as "Unknown exception" for any message no other rule matches.
 */
using System;
using System.Runtime.Serialization;

namespace PelvaNia.CE.SLS.Client.Exceptions
{
    [Serializable]
    public sealed class GeneralException : SLSException
    {

        private void SetExceptionErrorCode()
        {
            this.ErrorCode = SLSException.ERRORCODE_GENERAL_EXCEPTION;
        }

        //Constructors
        //============
        public GeneralException()
        {
            SetExceptionErrorCode();
        }

        internal GeneralException(string message)
            : base(message)
        {
            SetExceptionErrorCode();
        }

        internal GeneralException(string message, Exception inner)
            : base(message, inner)
        {
            SetExceptionErrorCode();
        }

        /// <summary>
        /// The code is reapplied after deserialization, so it is always 500.
        /// </summary>
        internal GeneralException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            SetExceptionErrorCode();
        }
    }
}

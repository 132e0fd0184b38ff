/*
 * Exception type whose ErrorCode is set to ERRORCODE_INVALID_PARAMETERS_EXCEPTION (400) by each
 * constructor. TranslateSoapException returns it for service messages containing "Invalid
 * parameters", unless an earlier rule in that method matched first.
 */
using System;
using System.Runtime.Serialization;

namespace PelvaNia.CE.SLS.Client.Exceptions
{
    [Serializable]
    public sealed class InvalidParametersException : SLSException
    {
        private void SetExceptionErrorCode()
        {
            this.ErrorCode = SLSException.ERRORCODE_INVALID_PARAMETERS_EXCEPTION;
        }

        //Constructors
        //============
        public InvalidParametersException()
        {
            SetExceptionErrorCode();
        }

        internal InvalidParametersException(string message)
            : base(message)
        {
            SetExceptionErrorCode();
        }

        internal InvalidParametersException(string message, Exception inner)
            : base(message, inner)
        {
            SetExceptionErrorCode();
        }

        /// <summary>
        /// After base deserialization the code is set again from the constant.
        /// </summary>
        internal InvalidParametersException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            SetExceptionErrorCode();
        }
    }
}

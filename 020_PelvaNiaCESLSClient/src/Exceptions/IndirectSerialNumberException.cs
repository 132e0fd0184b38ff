/*
 * Exception type whose ErrorCode is set to ERRORCODE_INDIRECT_SERIALNUMBER_EXCEPTION (415) in each
 * constructor. TranslateSoapException has no rule that produces it, so it reaches callers only
 * when code elsewhere constructs it directly.
 */
using System;
using System.Runtime.Serialization;

namespace PelvaNia.CE.SLS.Client.Exceptions
{
    [Serializable]
    public sealed class IndirectSerialNumberException : SLSException
    {
        private void SetExceptionErrorCode()
        {
            this.ErrorCode = SLSException.ERRORCODE_INDIRECT_SERIALNUMBER_EXCEPTION;
        }

        //Constructors
        //============
        public IndirectSerialNumberException()
        {
            SetExceptionErrorCode();
        }

        internal IndirectSerialNumberException(string message)
            : base(message)
        {
            SetExceptionErrorCode();
        }

        internal IndirectSerialNumberException(string message, Exception inner)
            : base(message, inner)
        {
            SetExceptionErrorCode();
        }

        /// <summary>
        /// ErrorCode is reset from the constant after deserialization rather than read from the
        /// serialized data.
        /// </summary>
        internal IndirectSerialNumberException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            SetExceptionErrorCode();
        }
    }
}

/*
 * Exception type whose ErrorCode is set to ERRORCODE_CUSTOMER_ACCOUNT_LOCKED_EXCEPTION (423) by
 * each constructor. TranslateSoapException returns it for messages containing "Customer account
 * locked", with the original exception as its inner exception.
 */
using System;
using System.Runtime.Serialization;

namespace PelvaNia.CE.SLS.Client.Exceptions
{
    [Serializable]
    public sealed class CustomerAccountLockedException : SLSException
    {
        private void SetExceptionErrorCode()
        {
            this.ErrorCode = SLSException.ERRORCODE_CUSTOMER_ACCOUNT_LOCKED_EXCEPTION;
        }

        //Constructors
        //============
        public CustomerAccountLockedException()
        {
            SetExceptionErrorCode();
        }

        internal CustomerAccountLockedException(string message)
            : base(message)
        {
            SetExceptionErrorCode();
        }

        internal CustomerAccountLockedException(string message, Exception inner)
            : base(message, inner)
        {
            SetExceptionErrorCode();
        }

        /// <summary>
        /// SetExceptionErrorCode runs after base deserialization, so the code comes from the
        /// constant, not from the stream.
        /// </summary>
        internal CustomerAccountLockedException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            SetExceptionErrorCode();
        }
    }
}

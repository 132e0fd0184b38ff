/*
 * Exception type with ErrorCode ERRORCODE_MAINTENANCE_FAULT_EXCEPTION (503).
 * TranslateSoapException returns it when the message contains "Service Unavailable" or "Service
 * unavailable". Both casings are checked because the matching is case-sensitive.
 */
using System;
using System.Runtime.Serialization;

namespace PelvaNia.CE.SLS.Client.Exceptions
{
    [Serializable]
    public sealed class MaintenanceFaultException : SLSException
    {
        private void SetExceptionErrorCode()
        {
            this.ErrorCode = SLSException.ERRORCODE_MAINTENANCE_FAULT_EXCEPTION;
        }

        //Constructors
        //============
        public MaintenanceFaultException()
        {
            SetExceptionErrorCode();
        }

        internal MaintenanceFaultException(string message)
            : base(message)
        {
            SetExceptionErrorCode();
        }

        internal MaintenanceFaultException(string message, Exception inner)
            : base(message, inner)
        {
            SetExceptionErrorCode();
        }

        /// <summary>
        /// The code is reassigned after deserialization, so it is always 503.
        /// </summary>
        internal MaintenanceFaultException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            SetExceptionErrorCode();
        }
    }
}

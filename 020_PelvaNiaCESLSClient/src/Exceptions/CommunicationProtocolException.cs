/*
 * Exception type whose ErrorCode is set to ERRORCODE_COMMPROTOCOL_FAULT_EXCEPTION (525) in every
 * constructor. TranslateSoapException returns it when the message contains "Could not create
 * SSL/TLS secure channel". Unlike its siblings, the class is not sealed.
 */
using System;
using System.Runtime.Serialization;

namespace PelvaNia.CE.SLS.Client.Exceptions
{
    [Serializable]
    public class CommunicationProtocolException : SLSException
    {
        private void SetExceptionErrorCode()
        {
            this.ErrorCode = SLSException.ERRORCODE_COMMPROTOCOL_FAULT_EXCEPTION;
        }

        //Constructors
        //============
        public CommunicationProtocolException()
        {
            SetExceptionErrorCode();
        }

        internal CommunicationProtocolException(string message)
            : base(message)
        {
            SetExceptionErrorCode();
        }

        internal CommunicationProtocolException(string message, Exception inner)
            : base(message, inner)
        {
            SetExceptionErrorCode();
        }

        /// <summary>
        /// ErrorCode is reassigned after base deserialization, so a deserialized instance still
        /// reports 525.
        /// </summary>
        internal CommunicationProtocolException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            SetExceptionErrorCode();
        }
    }
}

/*
 * Exception type whose ErrorCode is set to ERRORCODE_CLIENT_CERTIFICATE_EXCEPTION (401) by every
 * constructor. SLSResource.TranslateSoapException returns it for service messages containing
 * "Client Request certificate is invalid", and SignedXmlResource.LoadFrom throws it when no
 * signing certificate is configured.
 */
using System;
using System.Runtime.Serialization;

namespace PelvaNia.CE.SLS.Client.Exceptions
{
    [Serializable]
    public sealed class ClientCertificateException : SLSException
    {
        private void SetExceptionErrorCode()
        {
            this.ErrorCode = SLSException.ERRORCODE_CLIENT_CERTIFICATE_EXCEPTION;
        }

        //Constructors
        //============
        public ClientCertificateException()
        {
            SetExceptionErrorCode();
        }

        internal ClientCertificateException(string message)
            : base(message)
        {
            SetExceptionErrorCode();
        }

        internal ClientCertificateException(string message, Exception inner)
            : base(message, inner)
        {
            SetExceptionErrorCode();
        }

        /// <summary>
        /// The deserialization constructor also calls SetExceptionErrorCode, so ErrorCode is taken
        /// from the constant rather than from the serialized data.
        /// </summary>
        internal ClientCertificateException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            SetExceptionErrorCode();
        }
    }
}

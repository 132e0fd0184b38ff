/*
 * Four sealed exception types, each deriving from SLSException and stamping its own fixed
 * ErrorCode. Every constructor first chains to the matching base constructor and then calls a
 * private helper that assigns the type's constant. The code is therefore set whichever constructor
 * built the instance, the deserialization one included. Because the assignment runs after the base
 * constructor body, it replaces any ErrorCode the base set.
 */
using System;
using System.Runtime.Serialization;

namespace PelvaNia.CE.SLS.Client.Exceptions
{
    [Serializable]
    public sealed class UnknownSessionIDException : SLSException
    {
        /// <summary>
        /// Shared by all four constructors so the code is assigned in one place; the constant is
        /// reached unqualified, so it is a member of the SLSException hierarchy.
        /// </summary>
        private void SetExceptionErrorCode()
        {
            ErrorCode = ERRORCODE_UNKNOWN_SESSIONID_EXCEPTION;
        }

        /// <summary>
        /// Internal, unlike the public parameterless constructors of the other three types, so only
        /// this assembly can create it without a message.
        /// </summary>
        internal UnknownSessionIDException()
        {
            SetExceptionErrorCode();
        }

        internal UnknownSessionIDException(string message)
            : base(message)
        {
            SetExceptionErrorCode();
        }

        internal UnknownSessionIDException(string message, Exception inner)
            : base(message, inner)
        {
            SetExceptionErrorCode();
        }

        /// <summary>
        /// Runtime serialization calls this constructor when an instance is deserialized; setting
        /// ErrorCode again here keeps this type's code after a round trip.
        /// </summary>
        internal UnknownSessionIDException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            SetExceptionErrorCode();
        }
    }

    [Serializable]
    public sealed class UnknownSourceIDException : SLSException
    {
        private void SetExceptionErrorCode()
        {
            ErrorCode = ERRORCODE_UNKNOWN_SOURCEID_EXCEPTION;
        }

        /// <summary>
        /// Public, so code outside this assembly can create it, but only with no message or inner
        /// exception.
        /// </summary>
        public UnknownSourceIDException()
        {
            SetExceptionErrorCode();
        }

        internal UnknownSourceIDException(string message)
            : base(message)
        {
            SetExceptionErrorCode();
        }

        internal UnknownSourceIDException(string message, Exception inner)
            : base(message, inner)
        {
            SetExceptionErrorCode();
        }

        internal UnknownSourceIDException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            SetExceptionErrorCode();
        }
    }

    [Serializable]
    public sealed class UnknownSourceVersionException : SLSException
    {
        private void SetExceptionErrorCode()
        {
            ErrorCode = ERRORCODE_UNKNOWN_SOURCEVERSION_EXCEPTION;
        }

        public UnknownSourceVersionException()
        {
            SetExceptionErrorCode();
        }

        internal UnknownSourceVersionException(string message)
            : base(message)
        {
            SetExceptionErrorCode();
        }

        internal UnknownSourceVersionException(string message, Exception inner)
            : base(message, inner)
        {
            SetExceptionErrorCode();
        }

        internal UnknownSourceVersionException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            SetExceptionErrorCode();
        }
    }

    [Serializable]
    public sealed class VerificationMismatchException : SLSException
    {
        private void SetExceptionErrorCode()
        {
            ErrorCode = ERRORCODE_VERIFICATION_MISMATCH_EXCEPTION;
        }

        public VerificationMismatchException()
        {
            SetExceptionErrorCode();
        }

        internal VerificationMismatchException(string message)
            : base(message)
        {
            SetExceptionErrorCode();
        }

        internal VerificationMismatchException(string message, Exception inner)
            : base(message, inner)
        {
            SetExceptionErrorCode();
        }

        internal VerificationMismatchException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            SetExceptionErrorCode();
        }
    }
}

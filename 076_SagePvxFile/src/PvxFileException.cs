/*
 * Exception raised for native file failures. The two error-code constructors build the message
 * from the calling member's name, filled in by CallerMemberName unless passed explicitly, and the
 * ErrorCode name: a failed write from PvxTable reads "WriteRecord failed with the following error:
 * " followed by that name. A code with no enum name leaves the message ending after the colon.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.Serialization;
using Sage.Pvx.File.Enums;

namespace Sage.Pvx.File
{
    [Serializable]
    public class PvxFileException : Exception
    {
        public PvxFileException()
        {
            ;
        }

        public PvxFileException(string message, Exception innerException)
            : base(message, innerException)
        {
        }

        protected PvxFileException(SerializationInfo serializationInfo,
            StreamingContext streamingContext)
            : base(serializationInfo, streamingContext)
        {
        }

        public PvxFileException(string message)
            : base(message)
        {
        }

        public PvxFileException(int errorCode, [CallerMemberName] string memberName = "")
            : base(string.Format("{0} failed with the following error: {1}",
                memberName, Enum.GetName(typeof (ErrorCode), errorCode)))
        {
        }

        public PvxFileException(ErrorCode errorCode,
            [CallerMemberName] string memberName = "")
            : base(string.Format("{0} failed with the following error: {1}",
                memberName, Enum.GetName(typeof(ErrorCode), errorCode)))
        {
        }
    }
}

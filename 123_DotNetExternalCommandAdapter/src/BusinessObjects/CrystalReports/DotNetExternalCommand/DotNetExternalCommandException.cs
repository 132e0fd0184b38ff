/*
 * Exception that the assembly scan throws when it fails, carrying the failure's message and the
 * original exception as its inner exception.
 */
using System;
namespace BusinessObjects.CrystalReports.DotNetExternalCommand
{
    public class DotNetExternalCommandException : ApplicationException
    {
        public DotNetExternalCommandException(String errorString)
            : base(errorString)
        {
        }

        public DotNetExternalCommandException(String errorString, System.Exception innerException)
            : base(errorString, innerException)
        {
        }
    }
}

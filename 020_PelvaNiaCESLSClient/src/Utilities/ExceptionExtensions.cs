using System;
using System.Text;

namespace PelvaNia.CE.SLS.Client.Utilities
{
    internal static class ExceptionExtensions
    {
        /// <summary>Type, message and stack of the exception, and of each inner one when asked.</summary>
        public static string GenerateDiagnosticMessage(this Exception ex, bool includeInnerExceptions)
        {
            var sb = new StringBuilder();
            for (Exception e = ex; e != null; e = includeInnerExceptions ? e.InnerException : null)
            {
                if (e != ex) sb.Append(" ---> ");
                sb.AppendFormat("{0}: {1}", e.GetType().FullName, e.Message);
                if (e.StackTrace != null) sb.AppendLine().Append(e.StackTrace);
            }
            return sb.ToString();
        }
    }
}

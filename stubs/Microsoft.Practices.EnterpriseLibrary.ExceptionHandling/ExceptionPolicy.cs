// Stands in for Enterprise Library's Exception Handling Application Block (ExceptionPolicy).
// A policy here logs the exception (its name, type, message and stack) to the trace listeners,
// as an event-log logging handler would, and asks for no rethrow.
using System;
using System.Diagnostics;

namespace Microsoft.Practices.EnterpriseLibrary.ExceptionHandling
{
    public static class ExceptionPolicy
    {
        public static bool HandleException(Exception exceptionToHandle, string policyName)
        {
            if (exceptionToHandle == null) throw new ArgumentNullException(nameof(exceptionToHandle));
            if (string.IsNullOrEmpty(policyName)) throw new ArgumentException("policyName");
            Trace.TraceError("[{0}] {1}: {2}{3}{4}", policyName, exceptionToHandle.GetType().FullName,
                exceptionToHandle.Message, Environment.NewLine, exceptionToHandle.StackTrace);
            return false;
        }
    }
}

/*
 * Payload of one log event: trace severity, numeric event id and message text.
 */
using System.Diagnostics;

namespace PelvaNia.CE.SLS.Client
{
    public interface ISLSClientLogEventArgs
    {
        TraceEventType TraceEventType { get; }
        int Id { get; }
        string Message { get; }
    }
}

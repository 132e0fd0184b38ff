using System;
using System.Diagnostics;

namespace PelvaNia.CE.SLS.Client
{
    /// <summary>Writes each entry to the trace source, when set, and raises it as an event.</summary>
    public sealed class SLSClientLogging : ISLSClientLogging
    {
        public TraceSource TraceSource { get; set; }

        public event EventHandler<ISLSClientLogEventArgs> RaiseLogEvent;

        internal void LogEvent(TraceEventType type, int id, string message)
        {
            if (TraceSource != null)
                TraceSource.TraceEvent(type, id, message);
            RaiseLogEvent?.Invoke(this, new SLSClientLogEventArgs(type, id, message));
        }
    }

    public sealed class SLSClientLogEventArgs : EventArgs, ISLSClientLogEventArgs
    {
        public SLSClientLogEventArgs(TraceEventType traceEventType, int id, string message)
        {
            TraceEventType = traceEventType;
            Id = id;
            Message = message;
        }

        public TraceEventType TraceEventType { get; private set; }
        public int Id { get; private set; }
        public string Message { get; private set; }
    }
}

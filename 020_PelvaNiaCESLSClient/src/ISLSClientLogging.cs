/*
 * Exposes a settable TraceSource and a RaiseLogEvent event whose arguments carry severity, id and
 * message.
 */
using System;
using System.Diagnostics;

namespace PelvaNia.CE.SLS.Client
{
    public interface ISLSClientLogging
    {
        TraceSource TraceSource { get; set; }

        event EventHandler<ISLSClientLogEventArgs> RaiseLogEvent;
    }
}

using System.Runtime.InteropServices;

namespace PLINET
{
    /// <summary>
    /// The coclass interface: `new PLCOMMS()` creates the component PLCOMMSClass; its members are
    /// the transfer settings and methods of PLCOMMS___v1 and the events of __PLCOMMS.
    /// </summary>
    [ComImport]
    [Guid("6039D42A-0B28-422D-B727-A98BC92BA5BE")]
    [CoClass(typeof(PLCOMMSClass))]
    public interface PLCOMMS : PLCOMMS___v1, __PLCOMMS_Event
    {
    }

    /// <summary>
    /// The .NET events of the component's source interface __PLCOMMS, bound through __PLCOMMS_EventProvider.
    /// </summary>
    [ComVisible(false)]
    [ComEventInterface(typeof(__PLCOMMS), typeof(__PLCOMMS_EventProvider))]
    [TypeLibType(16)]
    public interface __PLCOMMS_Event
    {
        event __PLCOMMS_StartedEventHandler Started;
        event __PLCOMMS_CommandInfoEventHandler CommandInfo;
        event __PLCOMMS_StatusEventHandler Status;
        event __PLCOMMS_ProgressEventHandler Progress;
        event __PLCOMMS_CompleteEventHandler Complete;
        event __PLCOMMS_CancelledEventHandler Cancelled;
        event __PLCOMMS_ErrorEventHandler Error;
    }
}

/*
 * Connects a COM event source to .NET delegates, and declares the managed view of a COM class and
 * its dispatch interface. An event provider wraps an object cast to IConnectionPointContainer and
 * looks up one connection point lazily, on the first subscription to any of its seven events. Each
 * subscription creates its own sink helper, advises it on that connection point, and keeps the
 * returned cookie so that removal can unadvise it. When the last sink is removed, the connection
 * point is released and the provider's state is reset, so the next subscription starts the lookup
 * again. The COM class and the interface expose their members through runtime-implemented stubs
 * keyed by dispatch IDs.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace PLINET
{
    /// <summary>
    /// Sink object handed to IConnectionPoint.Advise. The COM source calls its methods, and each
    /// method forwards to the matching delegate field only when that field is non-null. The
    /// provider creates one helper per subscription and sets exactly one delegate field on it, so a
    /// helper advised for Progress still receives Started, Error and the other calls but ignores
    /// them.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __PLCOMMS_SinkHelper : __PLCOMMS
    {
        /// <summary>
        /// Public so the provider can assign one delegate per helper after Advise returns.
        /// Delegates left null make the matching callback a no-op.
        /// </summary>
        public __PLCOMMS_StartedEventHandler m_StartedDelegate;
        public __PLCOMMS_CommandInfoEventHandler m_CommandInfoDelegate;
        public __PLCOMMS_StatusEventHandler m_StatusDelegate;
        public __PLCOMMS_ProgressEventHandler m_ProgressDelegate;
        public __PLCOMMS_CompleteEventHandler m_CompleteDelegate;
        public __PLCOMMS_CancelledEventHandler m_CancelledDelegate;
        public __PLCOMMS_ErrorEventHandler m_ErrorDelegate;
        /// <summary>
        /// Cookie returned by Advise for this helper. The provider's remove accessors pass it to
        /// Unadvise, so it must stay unchanged while the helper is advised.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Callback with no arguments; it does nothing unless this helper was created by a Started
        /// subscription.
        /// </summary>
        public void Started()
        {
            if (m_StartedDelegate != null)
                m_StartedDelegate();
        }

        /// <summary>
        /// Passes the received text unchanged to the CommandInfo subscriber, if this helper has
        /// one.
        /// </summary>
        public void CommandInfo(string bstrInfo)
        {
            if (m_CommandInfoDelegate != null)
                m_CommandInfoDelegate(bstrInfo);
        }

        /// <summary>
        /// Forwards both the command string and the 16-bit result code exactly as they arrive from
        /// the COM side.
        /// </summary>
        public void Status(string bstrCommand, short iResult)
        {
            if (m_StatusDelegate != null)
                m_StatusDelegate(bstrCommand, iResult);
        }

        /// <summary>
        /// Forwards the double value unchanged; no range is checked or clamped here.
        /// </summary>
        public void Progress(double dPercentInBar)
        {
            if (m_ProgressDelegate != null)
                m_ProgressDelegate(dPercentInBar);
        }

        /// <summary>
        /// Forwards the success flag to the Complete subscriber, if any.
        /// </summary>
        public void Complete(bool bSuccess)
        {
            if (m_CompleteDelegate != null)
                m_CompleteDelegate(bSuccess);
        }

        /// <summary>
        /// Callback with no arguments, routed only when this helper holds a Cancelled delegate.
        /// </summary>
        public void Cancelled()
        {
            if (m_CancelledDelegate != null)
                m_CancelledDelegate();
        }

        /// <summary>
        /// Forwards both strings in the order received: source first, then description.
        /// </summary>
        public void Error(string bstrSource, string bstrDescription)
        {
            if (m_ErrorDelegate != null)
                m_ErrorDelegate(bstrSource, bstrDescription);
        }

        /// <summary>
        /// Internal constructor, so only code in this assembly, such as the event provider, creates
        /// helpers.
        /// </summary>
        internal __PLCOMMS_SinkHelper()
        {
        }
    }
}
namespace PLINET
{
    /// <summary>
    /// Turns COM connection-point notifications into the seven .NET events declared below. Every
    /// add and remove accessor locks on this instance, so subscriptions to different events are
    /// also serialized against each other. They share one connection point and one list of sink
    /// helpers.
    /// </summary>
    internal sealed class __PLCOMMS_EventProvider : __PLCOMMS_Event, IDisposable
    {
        /// <summary>
        /// Set once in the constructor and kept for the provider's lifetime. Init uses it each time
        /// the connection point must be looked up again.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds every advised sink helper, whatever its event. It is null before the first
        /// subscription and again after the last removal, so code must check for null before using
        /// it.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null means not yet initialised, or released after the last unsubscription. Add accessors
        /// test this field to decide whether Init must run.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        /// <summary>
        /// Looks up the connection point for the interface ID built below and starts an empty sink
        /// list. It overwrites both fields, so it is only called when m_ConnectionPoint is null.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint;
            // The interface ID is built from a fixed 16-byte array and must match the outgoing
            // interface the COM object exposes.
            Guid interfaceId = new Guid(new byte[16]
            {
0x43, 0x25, 0x4F, 0xC5, 40, 0x6C, 0xA6, 0x4A, 0x9D, 0xCA, 230, 0xF1, 0x4C, 0x2F, 0x6C, 0x8A
            });
            // An unknown interface ID makes FindConnectionPoint fail, and that failure propagates
            // out of the add accessor that triggered Init.
            m_ConnectionPointContainer.FindConnectionPoint(ref interfaceId, out connectionPoint);
            m_ConnectionPoint = connectionPoint;
            // A fresh list replaces any earlier one; after a full release the old list has already
            // been set to null.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Each subscription advises a separate sink. Adding the same delegate twice advises twice,
        /// so the handler runs twice per notification until it is removed twice.
        /// </summary>
        public event __PLCOMMS_StartedEventHandler Started
        {
            add
            {
                // Holds the lock across Init, Advise and the list update, so two subscribers
                // cannot both run Init or interleave their writes to the list.
                lock (this)
                {
                    // Runs on the first subscription and again after a full release has reset both
                    // fields.
                    if (m_ConnectionPoint == null)
                        Init();
                    // Created before Advise; if Advise throws, the sink is never added to the list
                    // and nothing needs undoing.
                    __PLCOMMS_SinkHelper sink = new __PLCOMMS_SinkHelper();
                    int cookie = 0;
                    // The COM source may start calling the sink as soon as Advise succeeds. Until
                    // the delegate is assigned a few lines below, those calls hit the null check
                    // and are dropped.
                    m_ConnectionPoint.Advise(sink, out cookie);
                    sink.m_dwCookie = cookie;
                    // Only this one delegate field is set; the other six stay null on this helper.
                    sink.m_StartedDelegate = value;
                    // Registered after a successful Advise, so every listed sink holds a valid
                    // cookie.
                    m_aEventSinkHelpers.Add(sink);
                }
            }
            // Searches the shared list for the first sink whose Started delegate equals the given
            // value, then unadvises and removes it. Delegate equality compares target and method,
            // so removing with a new delegate for the same method still matches. A value that
            // matches nothing leaves the state as it was.
            remove
            {
                lock (this)
                {
                    // Null here means nothing was subscribed, or everything was already removed;
                    // removal is then silently ignored.
                    if (m_aEventSinkHelpers != null)
                    {
                        int index = 0;
                        // Captures the size before any removal. The count check below uses this
                        // value, not the shrinking list.
                        int count = m_aEventSinkHelpers.Count;
                        if (0 < count)
                        {
                            do
                            {
                                __PLCOMMS_SinkHelper sink = (__PLCOMMS_SinkHelper)m_aEventSinkHelpers[index];
                                // Sinks from other events have a null Started delegate and are
                                // skipped, so only Started subscriptions can match.
                                if (sink.m_StartedDelegate != null && sink.m_StartedDelegate.Equals(value))
                                {
                                    // Removes from the list before calling Unadvise, so the sink
                                    // is gone from the list even if Unadvise throws.
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    // Uses the cookie stored at subscription time to detach this
                                    // sink from the COM source.
                                    m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                                    // Count is the size before removal, so this is true only when
                                    // the removed sink was the last one. Example: with two sinks,
                                    // the first removal sees count 2 and keeps the connection
                                    // point, and the second sees count 1 and releases it.
                                    if (count <= 1)
                                    {
                                        // Drops the runtime's reference to the connection point.
                                        // Setting both fields to null makes the next add run Init
                                        // again.
                                        System.Runtime.InteropServices.Marshal.ReleaseComObject((object)m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        m_aEventSinkHelpers = null;
                                    }
                                    // Stops after the first match, so duplicate subscriptions need
                                    // one remove each.
                                    break;
                                }
                                ++index;
                            }
                            while (index < count);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same add and remove pattern as Started, using the CommandInfo delegate field to tag and
        /// match sinks.
        /// </summary>
        public event __PLCOMMS_CommandInfoEventHandler CommandInfo
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();
                    __PLCOMMS_SinkHelper sink = new __PLCOMMS_SinkHelper();
                    int cookie = 0;
                    m_ConnectionPoint.Advise(sink, out cookie);
                    sink.m_dwCookie = cookie;
                    sink.m_CommandInfoDelegate = value;
                    m_aEventSinkHelpers.Add(sink);
                }
            }
            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        int index = 0;
                        int count = m_aEventSinkHelpers.Count;
                        if (0 < count)
                        {
                            do
                            {
                                __PLCOMMS_SinkHelper sink = (__PLCOMMS_SinkHelper)m_aEventSinkHelpers[index];
                                if (sink.m_CommandInfoDelegate != null && sink.m_CommandInfoDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                                    if (count <= 1)
                                    {
                                        System.Runtime.InteropServices.Marshal.ReleaseComObject((object)m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                                ++index;
                            }
                            while (index < count);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same pattern, tagging and matching sinks by the Status delegate, which carries a command
        /// string and a short result.
        /// </summary>
        public event __PLCOMMS_StatusEventHandler Status
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();
                    __PLCOMMS_SinkHelper sink = new __PLCOMMS_SinkHelper();
                    int cookie = 0;
                    m_ConnectionPoint.Advise(sink, out cookie);
                    sink.m_dwCookie = cookie;
                    sink.m_StatusDelegate = value;
                    m_aEventSinkHelpers.Add(sink);
                }
            }
            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        int index = 0;
                        int count = m_aEventSinkHelpers.Count;
                        if (0 < count)
                        {
                            do
                            {
                                __PLCOMMS_SinkHelper sink = (__PLCOMMS_SinkHelper)m_aEventSinkHelpers[index];
                                if (sink.m_StatusDelegate != null && sink.m_StatusDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                                    if (count <= 1)
                                    {
                                        System.Runtime.InteropServices.Marshal.ReleaseComObject((object)m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                                ++index;
                            }
                            while (index < count);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same pattern, with sinks tagged and matched by their Progress delegate.
        /// </summary>
        public event __PLCOMMS_ProgressEventHandler Progress
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();
                    __PLCOMMS_SinkHelper sink = new __PLCOMMS_SinkHelper();
                    int cookie = 0;
                    m_ConnectionPoint.Advise(sink, out cookie);
                    sink.m_dwCookie = cookie;
                    sink.m_ProgressDelegate = value;
                    m_aEventSinkHelpers.Add(sink);
                }
            }
            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        int index = 0;
                        int count = m_aEventSinkHelpers.Count;
                        if (0 < count)
                        {
                            do
                            {
                                __PLCOMMS_SinkHelper sink = (__PLCOMMS_SinkHelper)m_aEventSinkHelpers[index];
                                if (sink.m_ProgressDelegate != null && sink.m_ProgressDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                                    if (count <= 1)
                                    {
                                        System.Runtime.InteropServices.Marshal.ReleaseComObject((object)m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                                ++index;
                            }
                            while (index < count);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same pattern, with sinks tagged and matched by their Complete delegate.
        /// </summary>
        public event __PLCOMMS_CompleteEventHandler Complete
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();
                    __PLCOMMS_SinkHelper sink = new __PLCOMMS_SinkHelper();
                    int cookie = 0;
                    m_ConnectionPoint.Advise(sink, out cookie);
                    sink.m_dwCookie = cookie;
                    sink.m_CompleteDelegate = value;
                    m_aEventSinkHelpers.Add(sink);
                }
            }
            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        int index = 0;
                        int count = m_aEventSinkHelpers.Count;
                        if (0 < count)
                        {
                            do
                            {
                                __PLCOMMS_SinkHelper sink = (__PLCOMMS_SinkHelper)m_aEventSinkHelpers[index];
                                if (sink.m_CompleteDelegate != null && sink.m_CompleteDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                                    if (count <= 1)
                                    {
                                        System.Runtime.InteropServices.Marshal.ReleaseComObject((object)m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                                ++index;
                            }
                            while (index < count);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same pattern, with sinks tagged and matched by their Cancelled delegate.
        /// </summary>
        public event __PLCOMMS_CancelledEventHandler Cancelled
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();
                    __PLCOMMS_SinkHelper sink = new __PLCOMMS_SinkHelper();
                    int cookie = 0;
                    m_ConnectionPoint.Advise(sink, out cookie);
                    sink.m_dwCookie = cookie;
                    sink.m_CancelledDelegate = value;
                    m_aEventSinkHelpers.Add(sink);
                }
            }
            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        int index = 0;
                        int count = m_aEventSinkHelpers.Count;
                        if (0 < count)
                        {
                            do
                            {
                                __PLCOMMS_SinkHelper sink = (__PLCOMMS_SinkHelper)m_aEventSinkHelpers[index];
                                if (sink.m_CancelledDelegate != null && sink.m_CancelledDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                                    if (count <= 1)
                                    {
                                        System.Runtime.InteropServices.Marshal.ReleaseComObject((object)m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                                ++index;
                            }
                            while (index < count);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same pattern, with sinks tagged and matched by their Error delegate. The last removal of
        /// any event type releases the shared connection point.
        /// </summary>
        public event __PLCOMMS_ErrorEventHandler Error
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();
                    __PLCOMMS_SinkHelper sink = new __PLCOMMS_SinkHelper();
                    int cookie = 0;
                    m_ConnectionPoint.Advise(sink, out cookie);
                    sink.m_dwCookie = cookie;
                    sink.m_ErrorDelegate = value;
                    m_aEventSinkHelpers.Add(sink);
                }
            }
            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        int index = 0;
                        int count = m_aEventSinkHelpers.Count;
                        if (0 < count)
                        {
                            do
                            {
                                __PLCOMMS_SinkHelper sink = (__PLCOMMS_SinkHelper)m_aEventSinkHelpers[index];
                                if (sink.m_ErrorDelegate != null && sink.m_ErrorDelegate.Equals(value))
                                {
                                    m_aEventSinkHelpers.RemoveAt(index);
                                    m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                                    if (count <= 1)
                                    {
                                        System.Runtime.InteropServices.Marshal.ReleaseComObject((object)m_ConnectionPoint);
                                        m_ConnectionPoint = null;
                                        m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                                ++index;
                            }
                            while (index < count);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Takes the COM object as a plain object. The connection point lookup is deferred to the
        /// first subscription.
        /// </summary>
        public __PLCOMMS_EventProvider(object ConnectionPointContainer_Renamed)
        {
            // The cast asks the COM object for IConnectionPointContainer and throws
            // InvalidCastException if the object does not implement it.
            m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)ConnectionPointContainer_Renamed;
        }

        /// <summary>
        /// Does not unadvise the sinks or release the connection point. It calls the Finalize
        /// method through reflection and then stops the garbage collector from finalizing this
        /// instance.
        /// </summary>
        public void Dispose()
        {
            // Reflection is needed because Finalize is protected on object. BindingFlags.Instance
            // with NonPublic selects that declaration.
            typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            GC.SuppressFinalize(this);
        }
    }
}
namespace PLINET
{
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("21F3D586-C7B7-4F3A-AB56-A7588AD9F6B4")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComSourceInterfaces("PLINET.__PLCOMMS\0\0")]
    public partial class PLCOMMSClass : _PLCOMMS, PLCOMMS, __PLCOMMS_Event
    {
        /// <summary>
        /// The class body declares only these four members; the runtime routes each extern
        /// InternalCall stub to the COM object. Execute takes an optional ExecAsync flag (default
        /// false) and a POST string passed by reference, marshaled as BSTR in both directions, so
        /// the COM side can replace it.
        /// </summary>
        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Execute([In] [Optional] [DefaultParameterValue(false)] bool ExecAsync, [In] [Out] [Optional] [DefaultParameterValue("")] [MarshalAs(UnmanagedType.BStr)] ref string POST);

        /// <summary>
        /// Dispatch ID matches Cancel on the interface below; no arguments and no return value.
        /// </summary>
        [DispId(1610809355)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Cancel();

        /// <summary>
        /// Same dispatch ID as Retry on the interface below; takes no arguments.
        /// </summary>
        [DispId(1610809356)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Retry();

        /// <summary>
        /// Same dispatch ID as ShutDown on the interface below; takes no arguments.
        /// </summary>
        [DispId(1610809358)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ShutDown();
    }
}
namespace PLINET
{
    /// <summary>
    /// Dispatchable COM interface, identified by the GUID above. Every member carries a dispatch
    /// ID, repeated on each accessor so that get and put map to the same dispatch member.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [Guid("4E0030C7-30F2-498A-A676-0608BDC4CC68")]
    public interface PLCOMMS___v0
    {
        /// <summary>
        /// Typed with an enum from InetCtlsObjects, so that assembly must be referenced to compile
        /// or call this property.
        /// </summary>
        [DispId(1073938445)]
        InetCtlsObjects.DataTypeConstants FetchMode
        {
            [DispId(1073938445)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1073938445)]
            [param: In]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        /// String property marshaled as BSTR in both directions; the [In] on the setter marks the
        /// value as input only.
        /// </summary>
        [DispId(1745027076)]
        string FTPScript
        {
            [DispId(1745027076)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1745027076)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }

        [DispId(1745027075)]
        int Timeout
        {
            [DispId(1745027075)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1745027075)]
            [param: In]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }

        [DispId(1745027074)]
        int Delays
        {
            [DispId(1745027074)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1745027074)]
            [param: In]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }

        [DispId(1745027073)]
        bool Interactive
        {
            [DispId(1745027073)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1745027073)]
            [param: In]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        /// Same signature and dispatch ID as PLCOMMSClass.Execute, so calls through this interface
        /// reach the same COM method.
        /// </summary>
        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Execute([In] [Optional] [DefaultParameterValue(false)] bool ExecAsync, [In] [Out] [Optional] [DefaultParameterValue("")] [MarshalAs(UnmanagedType.BStr)] ref string POST);

        [DispId(1610809355)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Cancel();

        [DispId(1610809356)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Retry();

        [DispId(1610809358)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ShutDown();

        /// <summary>
        /// Read-only: there is no setter. The value comes back as a COM VARIANT mapped to object,
        /// so callers must check its runtime type before casting.
        /// </summary>
        [DispId(1745027072)]
        object HTTPResponseBuffer
        {
            [DispId(1745027072)]
            [return: MarshalAs(UnmanagedType.Struct)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }

        /// <summary>
        /// Enum-typed property from InetCtlsObjects, with both get and set mapped to one dispatch
        /// ID.
        /// </summary>
        [DispId(1073938460)]
        InetCtlsObjects.AccessConstants AccessType
        {
            [DispId(1073938460)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1073938460)]
            [param: In]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }

        [DispId(1073938461)]
        bool AccessAuthenticate
        {
            [DispId(1073938461)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1073938461)]
            [param: In]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        /// The following three string properties all marshal as BSTR through get and put accessors.
        /// </summary>
        [DispId(1073938462)]
        string NamedProxy
        {
            [DispId(1073938462)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1073938462)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }

        [DispId(1073938463)]
        string ProxyUserName
        {
            [DispId(1073938463)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1073938463)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }

        [DispId(1073938464)]
        string ProxyPassword
        {
            [DispId(1073938464)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1073938464)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        /// Integer property exposed through the same dispatch ID on both accessors; no range is
        /// enforced on the managed side.
        /// </summary>
        [DispId(1073938478)]
        int SolutionID
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1073938478)]
            get;
            [param: In]
            [DispId(1073938478)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }
    }
}

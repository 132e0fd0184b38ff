/*
 * Bridges COM connection-point events from a control to .NET delegates. When a Click, DblClick or
 * KeyPress handler is added to the event provider, the provider looks up the control's connection
 * point on first use. It then creates a fresh sink helper, advises it and keeps it in a list. The
 * control calls the sink's dispinterface methods, and the sink forwards each call to the one
 * delegate it holds. Removing a handler unadvises the first sink whose delegate equals it; if that
 * was the last sink, the connection point is released so a later add starts over. Every
 * subscription change runs under a lock on the provider instance.
 */
using System;
using System.Threading;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
namespace prjBelraTorGIF {
    /// <summary>
    /// One sink is created per subscribed handler and holds at most one non-null delegate, so calls
    /// for events it was not subscribed to are ignored.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __BelraTorGIF_SinkHelper : __BelraTorGIF
    {
        /// <summary>
        /// Cookie returned by Advise; the provider passes it back to Unadvise to detach exactly
        /// this sink.
        /// </summary>
        public int m_dwCookie;
        public __BelraTorGIF_ClickEventHandler m_ClickDelegate;
        public __BelraTorGIF_DblClickEventHandler m_DblClickDelegate;
        public __BelraTorGIF_KeyPressEventHandler m_KeyPressDelegate;
        /// <summary>
        /// The provider assigns the delegate only after Advise returns, so an event raised in that
        /// gap finds it null and is dropped.
        /// </summary>
        public void Click()
        {
            if (m_ClickDelegate != null)
            {
                m_ClickDelegate();
                return;
            }
        }
        public void DblClick()
        {
            if (m_DblClickDelegate != null)
            {
                m_DblClickDelegate();
                return;
            }
        }
        /// <summary>
        /// keyAscii is passed by reference, so a value the handler writes goes back to whoever
        /// raised the event.
        /// </summary>
        public void KeyPress(ref short keyAscii)
        {
            if (m_KeyPressDelegate != null)
            {
                m_KeyPressDelegate(ref keyAscii);
                return;
            }
        }
        /// <summary>
        /// Internal, so only this assembly creates sinks; the fields start empty and the provider
        /// fills them after Advise.
        /// </summary>
        internal __BelraTorGIF_SinkHelper()
        {
            m_dwCookie = 0;
            m_ClickDelegate = null;
            m_DblClickDelegate = null;
            m_KeyPressDelegate = null;
        }
    }
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FControl)]
    [ComSourceInterfaces("prjBelraTorGIF.__BelraTorGIF\0\0")]
    [Guid("409F8691-04DE-44EE-94C4-9A918385AE96")]
    public partial class BelraTorGIFClass : _BelraTorGIF, BelraTorGIF, __BelraTorGIF_Event
    {
        /// <summary>
        /// The DispId must stay equal to the one on _BelraTorGIF.ShowAbout, because the call is
        /// dispatched by that id.
        /// </summary>
        [DispId(-552)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ShowAbout();
    }
    /// <summary>
    /// These delegates are hidden from COM and serve only as the .NET targets the sink helper
    /// forwards to.
    /// </summary>
    [ComVisible(false)]
    public delegate void __BelraTorGIF_ClickEventHandler();
    [ComVisible(false)]
    public delegate void __BelraTorGIF_DblClickEventHandler();
    [ComVisible(false)]
    public delegate void __BelraTorGIF_KeyPressEventHandler([In] [Out] ref short KeyAscii);
    internal sealed partial class __BelraTorGIF_EventProvider : __BelraTorGIF_Event, IDisposable
    {
        /// <summary>
        /// Set once by the constructor and reused by Init each time the connection is rebuilt.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds the live sinks; it is null before the first add and again after the last remove.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null here means "not connected" and makes the add methods call Init.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;
        /// <summary>
        /// Callers hold the lock when calling this. FindConnectionPoint uses the GUID to pick which
        /// outgoing interface's connection point to return, and a new empty sink list replaces any
        /// earlier one.
        /// </summary>
        private void Init()
        {
            IConnectionPoint connectionPoint = null;
            Guid eventsGuid = new Guid(new byte[16]
            {
                0xF8,
                0x5F,
                0x87,
                0xDB,
                99,
                0x74,
                0xB6,
                0x42,
                0x85,
                0x43,
                22,
                0x15,
                0x43,
                65,
                0x74,
                68
            });
            m_ConnectionPointContainer.FindConnectionPoint(ref eventsGuid, out connectionPoint);
            m_ConnectionPoint = (IConnectionPoint)connectionPoint;
            m_aEventSinkHelpers = new ArrayList();
        }
        /// <summary>
        /// Each call advises a new sink, even for a handler that is already subscribed. Adding the
        /// same handler twice therefore yields two sinks and two cookies, which must be removed
        /// separately.
        /// </summary>
        public void add_Click(__BelraTorGIF_ClickEventHandler handler)
        {
            __BelraTorGIF_SinkHelper sinkHelper;
            bool lockTaken = false;
            try
            {
                // Passing lockTaken lets the finally block release the monitor only if it was
                // actually acquired.
                Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new __BelraTorGIF_SinkHelper();
                int cookie = 0;
                // If Advise throws, the sink has not yet been added to the list, so nothing is
                // left behind to unadvise.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_ClickDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }
        /// <summary>
        /// Scans the list linearly and stops at the first sink whose Click delegate equals the
        /// handler, meaning the same target and method. An unknown handler, or a provider with no
        /// list, leaves everything unchanged.
        /// </summary>
        public void remove_Click(__BelraTorGIF_ClickEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    // count is read before RemoveAt, so a count of 1 means the list has just
                    // become empty.
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        do
                        {
                            __BelraTorGIF_SinkHelper sinkHelper = (__BelraTorGIF_SinkHelper)m_aEventSinkHelpers[index];
                            if (sinkHelper.m_ClickDelegate != null && sinkHelper.m_ClickDelegate.Equals(handler))
                            {
                                // The sink is dropped from the list before Unadvise, so it is gone
                                // from the list even if Unadvise throws.
                                m_aEventSinkHelpers.RemoveAt(index);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                // Example: with two Click sinks, removing one sees count 2 and
                                // keeps the connection. Removing the other sees count 1, releases
                                // the connection point and nulls both fields, so the next add
                                // calls Init again.
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index++;
                        }
                        while (index < count);
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }
        /// <summary>
        /// Same pattern as add_Click, but the handler goes into the sink's DblClick slot.
        /// </summary>
        public void add_DblClick(__BelraTorGIF_DblClickEventHandler handler)
        {
            __BelraTorGIF_SinkHelper sinkHelper;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new __BelraTorGIF_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_DblClickDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }
        /// <summary>
        /// Same scan as remove_Click, but it matches only the DblClick slot, so a Click sink
        /// holding an equal delegate is never removed here.
        /// </summary>
        public void remove_DblClick(__BelraTorGIF_DblClickEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        do
                        {
                            __BelraTorGIF_SinkHelper sinkHelper = (__BelraTorGIF_SinkHelper)m_aEventSinkHelpers[index];
                            if (sinkHelper.m_DblClickDelegate != null && sinkHelper.m_DblClickDelegate.Equals(handler))
                            {
                                m_aEventSinkHelpers.RemoveAt(index);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index++;
                        }
                        while (index < count);
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }
        /// <summary>
        /// Same pattern as add_Click, but the handler goes into the sink's KeyPress slot.
        /// </summary>
        public void add_KeyPress(__BelraTorGIF_KeyPressEventHandler handler)
        {
            __BelraTorGIF_SinkHelper sinkHelper;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new __BelraTorGIF_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_KeyPressDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }
        /// <summary>
        /// Mirrors remove_Click for the KeyPress slot. Removing the last sink of any kind tears
        /// down the connection point shared by all three events, because the list is then empty.
        /// </summary>
        public void remove_KeyPress(__BelraTorGIF_KeyPressEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        do
                        {
                            __BelraTorGIF_SinkHelper sinkHelper = (__BelraTorGIF_SinkHelper)m_aEventSinkHelpers[index];
                            if (sinkHelper.m_KeyPressDelegate != null && sinkHelper.m_KeyPressDelegate.Equals(handler))
                            {
                                m_aEventSinkHelpers.RemoveAt(index);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            index++;
                        }
                        while (index < count);
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }
        /// <summary>
        /// Only stores the container; the cast fails here if the object does not implement
        /// IConnectionPointContainer, and no connection is made until the first handler is added.
        /// </summary>
        public __BelraTorGIF_EventProvider(object connectionPointContainer)
        {
            m_ConnectionPointContainer = (IConnectionPointContainer)connectionPointContainer;
        }
        /// <summary>
        /// Teardown is left to ReleaseConnection, and finalization is then suppressed for this
        /// instance.
        /// </summary>
        public void Dispose()
        {
            ReleaseConnection();
            GC.SuppressFinalize(this);
        }
    }
    /// <summary>
    /// Dual interface of the control. Late-bound callers reach each member through its DispId, so
    /// changing an id changes which member such a call reaches.
    /// </summary>
    [Guid("0C99F8F9-9806-4B82-9BD5-93F87965A78E")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [ComImport]
    public interface _BelraTorGIF
    {
        [DispId(1745027078)]
        string Filename { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(1745027077)]
        int FrameStart { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(1745027076)]
        int FrameEnd { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(1745027075)]
        int Speed { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(1745027074)]
        bool LoopAnimation { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(1745027073)]
        bool PauseAnimation { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(1745027072)]
        int CurrentFrame { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(-552)]
        void ShowAbout();
    }
    /// <summary>
    /// Event dispinterface that the sink helper implements. The source raises events through
    /// IDispatch by DispId, so the ids, not the method names, decide which sink method runs.
    /// </summary>
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [Guid("DB875FF8-7463-42B6-8543-161543417444")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [ComImport]
    public interface __BelraTorGIF
    {
        /// <summary>
        /// PreserveSig keeps the declared signature, so no HRESULT is translated into an exception
        /// on these calls.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(1)]
        void Click();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        void DblClick();
        /// <summary>
        /// In/Out by reference lets a value changed by the handler travel back to the caller that
        /// raised the event.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(-603)]
        void KeyPress([In] [Out] ref short KeyAscii);
    }
}

/*
 * Turns .NET event subscriptions into COM connection-point advises for the five Explorer events.
 * The constructor keeps the object's connection point container, and the first add calls Init,
 * which finds the connection point and creates the sink list. Each add advises a new sink helper
 * holding one delegate. Each remove unadvises the first sink holding an equal delegate, and after
 * the last one it releases the connection point so the next add starts over. All adds and removes
 * lock on the provider.
 */
using System.Collections;

using System.Runtime.InteropServices;
namespace ObtaNor
{

    internal sealed partial class IExplorerEvents_EventProvider : IExplorerEvents_Event, System.IDisposable
    {
        /// <summary>
        /// Needs m_ConnectionPointContainer from the constructor. It stores the connection point
        /// and a fresh empty sink list together, so later code can treat them as null or non-null
        /// as a pair.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tempConnectionPoint = null;
            System.Guid tmpguid = new System.Guid(new byte[]
            {
                        0xc,
                        0xd,
                        0x90,
                        0x57,
                        0x7,
                        0x8a,
                        0xc9,
                        0x40,
                        0xa8,
                        0x93,
                        0xc2,
                        0x2,
                        0xd7,
                        0xe0,
                        0xdc,
                        0x7
            });
            // The guid built from the byte array goes by ref because the COM method takes a
            // pointer to the interface ID.
            m_ConnectionPointContainer.FindConnectionPoint(ref tmpguid, out tempConnectionPoint);
            m_ConnectionPoint = tempConnectionPoint;
            m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Each subscription gets its own sink and cookie. Adding the same handler twice therefore
        /// advises twice, and the handler runs twice per event.
        /// </summary>
        public event IExplorerEvents_OnQuitEventHandler OnQuit
        {
            add
            {
                IExplorerEvents_SinkHelper EvSink;
                int Cookie;
                // The lock makes the lazy Init and the list update one step with respect to other
                // adds and removes on this provider.
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        // A null connection point means either first use or that a previous remove
                        // released everything. Init rebuilds both fields.
                        Init();
                    }
                    EvSink = new IExplorerEvents_SinkHelper();
                    Cookie = 0;
                    // Advise registers the sink with the COM object and returns the cookie that
                    // Unadvise needs later. If Advise throws, the sink is never added to the list.
                    m_ConnectionPoint.Advise(EvSink, out Cookie);
                    EvSink.m_dwCookie = (System.Int32)Cookie;
                    // The delegate is set after Advise, so an event raised in between reaches a
                    // sink with no handler and is ignored.
                    EvSink.m_OnQuitDelegate = value;
                    m_aEventSinkHelpers.Add(EvSink);
                }
            }
            // Example: with OnQuit and OnConnect subscribed, the list holds two sinks. Removing
            // the OnQuit handler sees Count 2, removes index 0, unadvises it and keeps the
            // connection point. Removing OnConnect then sees Count 1 and also releases the point.
            remove
            {
                lock (this)
                {
                    // A null list means nothing is subscribed, so the remove does nothing. A
                    // handler that matches no sink is ignored in the same way.
                    if (m_aEventSinkHelpers != null)
                    {
                        // Reading Count once works because the loop breaks right after its single
                        // RemoveAt.
                        int Count = m_aEventSinkHelpers.Count;
                        for (int i = 0; i < Count; i++)
                        {
                            IExplorerEvents_SinkHelper TestEvSink = (IExplorerEvents_SinkHelper)m_aEventSinkHelpers[i];
                            // Only sinks built for this event have this field set. Delegate Equals
                            // compares target and method, so a newly created delegate for the same
                            // method and instance still matches. Only the first match is removed.
                            if (TestEvSink.m_OnQuitDelegate != null && TestEvSink.m_OnQuitDelegate.Equals(value))
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                // Unadvise uses the cookie saved at add time to stop the COM
                                // object calling this sink.
                                m_ConnectionPoint.Unadvise(TestEvSink.m_dwCookie);
                                // Count was read before RemoveAt, so Count <= 1 means the list is
                                // now empty. The connection point is then released and both fields
                                // are nulled, which sends the next add back through Init.
                                if (Count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same pattern as OnQuit, storing the handler in m_OnViewLoadedDelegate. The handler
        /// receives one string from the COM object.
        /// </summary>
        public event IExplorerEvents_OnViewLoadedEventHandler OnViewLoaded
        {
            add
            {
                IExplorerEvents_SinkHelper EvSink;
                int Cookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    EvSink = new IExplorerEvents_SinkHelper();
                    Cookie = 0;
                    m_ConnectionPoint.Advise(EvSink, out Cookie);
                    EvSink.m_dwCookie = (System.Int32)Cookie;
                    EvSink.m_OnViewLoadedDelegate = value;
                    m_aEventSinkHelpers.Add(EvSink);
                }
            }
            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        int Count = m_aEventSinkHelpers.Count;
                        for (int i = 0; i < Count; i++)
                        {
                            IExplorerEvents_SinkHelper TestEvSink = (IExplorerEvents_SinkHelper)m_aEventSinkHelpers[i];
                            if (TestEvSink.m_OnViewLoadedDelegate != null && TestEvSink.m_OnViewLoadedDelegate.Equals(value))
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(TestEvSink.m_dwCookie);
                                if (Count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same pattern, using m_OnConnectDelegate. The handler receives two strings.
        /// </summary>
        public event IExplorerEvents_OnConnectEventHandler OnConnect
        {
            add
            {
                IExplorerEvents_SinkHelper EvSink;
                int Cookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    EvSink = new IExplorerEvents_SinkHelper();
                    Cookie = 0;
                    m_ConnectionPoint.Advise(EvSink, out Cookie);
                    EvSink.m_dwCookie = (System.Int32)Cookie;
                    EvSink.m_OnConnectDelegate = value;
                    m_aEventSinkHelpers.Add(EvSink);
                }
            }
            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        int Count = m_aEventSinkHelpers.Count;
                        for (int i = 0; i < Count; i++)
                        {
                            IExplorerEvents_SinkHelper TestEvSink = (IExplorerEvents_SinkHelper)m_aEventSinkHelpers[i];
                            if (TestEvSink.m_OnConnectDelegate != null && TestEvSink.m_OnConnectDelegate.Equals(value))
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(TestEvSink.m_dwCookie);
                                if (Count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same pattern, using m_OnDisconnectDelegate with a parameterless handler.
        /// </summary>
        public event IExplorerEvents_OnDisconnectEventHandler OnDisconnect
        {
            add
            {
                IExplorerEvents_SinkHelper EvSink;
                int Cookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    EvSink = new IExplorerEvents_SinkHelper();
                    Cookie = 0;
                    m_ConnectionPoint.Advise(EvSink, out Cookie);
                    EvSink.m_dwCookie = (System.Int32)Cookie;
                    EvSink.m_OnDisconnectDelegate = value;
                    m_aEventSinkHelpers.Add(EvSink);
                }
            }
            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        int Count = m_aEventSinkHelpers.Count;
                        for (int i = 0; i < Count; i++)
                        {
                            IExplorerEvents_SinkHelper TestEvSink = (IExplorerEvents_SinkHelper)m_aEventSinkHelpers[i];
                            if (TestEvSink.m_OnDisconnectDelegate != null && TestEvSink.m_OnDisconnectDelegate.Equals(value))
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(TestEvSink.m_dwCookie);
                                if (Count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same pattern, using m_OnLaunchTaskDelegate. Its handler's last parameter is a ref int,
        /// which it can write back to the COM caller through the sink.
        /// </summary>
        public event IExplorerEvents_OnLaunchTaskEventHandler OnLaunchTask
        {
            add
            {
                IExplorerEvents_SinkHelper EvSink;
                int Cookie;
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }
                    EvSink = new IExplorerEvents_SinkHelper();
                    Cookie = 0;
                    m_ConnectionPoint.Advise(EvSink, out Cookie);
                    EvSink.m_dwCookie = (System.Int32)Cookie;
                    EvSink.m_OnLaunchTaskDelegate = value;
                    m_aEventSinkHelpers.Add(EvSink);
                }
            }
            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        int Count = m_aEventSinkHelpers.Count;
                        for (int i = 0; i < Count; i++)
                        {
                            IExplorerEvents_SinkHelper TestEvSink = (IExplorerEvents_SinkHelper)m_aEventSinkHelpers[i];
                            if (TestEvSink.m_OnLaunchTaskDelegate != null && TestEvSink.m_OnLaunchTaskDelegate.Equals(value))
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(TestEvSink.m_dwCookie);
                                if (Count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// aObj must implement IConnectionPointContainer or the cast throws InvalidCastException.
        /// Nothing is advised until the first add.
        /// </summary>
        public IExplorerEvents_EventProvider(object aObj)
        {
            m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)aObj;
        }

		/// <summary>
		/// The source of the connection point, set once by the constructor.
		/// </summary>
		System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds one sink helper per live subscription across all five events. It is null before
        /// the first add and after the last remove.
        /// </summary>
        ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// All five events share this point, since Init looks up only one. It is null exactly when
        /// the sink list is null.
        /// </summary>
        System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        public void Dispose()
        {
            this.Finalize();
            System.GC.SuppressFinalize(this);
        }

    }
}

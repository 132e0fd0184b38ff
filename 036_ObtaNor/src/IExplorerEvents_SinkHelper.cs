/*
 * Receives IExplorerEvents calls from the COM object for one subscription and forwards them to the
 * single delegate field the event provider filled in. The other delegate fields stay null, so
 * those calls do nothing. m_dwCookie keeps the Advise cookie so the provider can later Unadvise
 * this sink.
 */
namespace ObtaNor
{

    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class IExplorerEvents_SinkHelper : IExplorerEvents
    {
        public int m_dwCookie;
        public void OnQuit()
        {
            if (m_OnQuitDelegate != null)
            {
                m_OnQuitDelegate();
            }
        }

        public void OnViewLoaded(string a)
        {
            if (m_OnViewLoadedDelegate != null)
            {
                m_OnViewLoadedDelegate(a);
            }
        }

        public void OnConnect(string a, string b)
        {
            if (m_OnConnectDelegate != null)
            {
                m_OnConnectDelegate(a, b);
            }
        }

        public void OnDisconnect()
        {
            if (m_OnDisconnectDelegate != null)
            {
                m_OnDisconnectDelegate();
            }
        }

        /// <summary>
        /// f is passed by ref, so a value the handler writes to it flows back to the COM caller.
        /// With no handler, f is left as received.
        /// </summary>
        public void OnLaunchTask(int a, string b, string c, string d, object e, ref int f)
        {
            if (m_OnLaunchTaskDelegate != null)
            {
                m_OnLaunchTaskDelegate(a, b, c, d, e, ref f);
            }
        }

        public IExplorerEvents_OnQuitEventHandler m_OnQuitDelegate;
        public IExplorerEvents_OnViewLoadedEventHandler m_OnViewLoadedDelegate;
        public IExplorerEvents_OnConnectEventHandler m_OnConnectDelegate;
        public IExplorerEvents_OnDisconnectEventHandler m_OnDisconnectDelegate;
        public IExplorerEvents_OnLaunchTaskEventHandler m_OnLaunchTaskDelegate;

        /// <summary>
        /// The constructor is internal, so only this assembly can create sinks. All fields start at
        /// zero or null.
        /// </summary>
        internal IExplorerEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_OnQuitDelegate = null;
            m_OnViewLoadedDelegate = null;
            m_OnConnectDelegate = null;
            m_OnDisconnectDelegate = null;
            m_OnLaunchTaskDelegate = null;
        }

    }
}

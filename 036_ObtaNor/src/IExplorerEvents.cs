using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace ObtaNor
{
    /// <summary>
    /// The explorer's outgoing event interface, raised through its connection point.
    /// </summary>
    [ComImport, Guid("57900D0C-8A07-40C9-A893-C202D7E0DC07"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType((short)0x1000)]
    public interface IExplorerEvents
    {
        [DispId(1)]
        void OnQuit();

        [DispId(2)]
        void OnViewLoaded([In] [MarshalAs(UnmanagedType.BStr)] string ViewName);

        [DispId(3)]
        void OnConnect([In] [MarshalAs(UnmanagedType.BStr)] string User, [In] [MarshalAs(UnmanagedType.BStr)] string Company);

        [DispId(4)]
        void OnDisconnect();

        [DispId(5)]
        void OnLaunchTask([In] int Id, [In] [MarshalAs(UnmanagedType.BStr)] string User, [In] [MarshalAs(UnmanagedType.BStr)] string Password, [In] [MarshalAs(UnmanagedType.BStr)] string Company, [In] [MarshalAs(UnmanagedType.Struct)] object DataValues, [In] [Out] ref int CursorDelay);
    }

    /// <summary>
    /// The .NET events of the explorer.
    /// </summary>
    [ComVisible(false), ComEventInterface(typeof(IExplorerEvents), typeof(IExplorerEvents_EventProvider)), TypeLibType((short)16)]
    public interface IExplorerEvents_Event
    {
        event IExplorerEvents_OnQuitEventHandler OnQuit;

        event IExplorerEvents_OnViewLoadedEventHandler OnViewLoaded;

        event IExplorerEvents_OnConnectEventHandler OnConnect;

        event IExplorerEvents_OnDisconnectEventHandler OnDisconnect;

        event IExplorerEvents_OnLaunchTaskEventHandler OnLaunchTask;
    }

    [ComVisible(false)]
    public delegate void IExplorerEvents_OnViewLoadedEventHandler(string ViewName);

    [ComVisible(false)]
    public delegate void IExplorerEvents_OnConnectEventHandler(string User, string Company);

    [ComVisible(false)]
    public delegate void IExplorerEvents_OnLaunchTaskEventHandler(int Id, string User, string Password, string Company, object DataValues, ref int CursorDelay);
}

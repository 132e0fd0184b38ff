/*
 * Binds an imported COM class whose calls connect with product, user, password and company
 * strings, load a view, refresh, call BringToFront and disconnect. It also has three read-write
 * properties. Every member is extern, so the runtime forwards each call to the COM object by its
 * DispId. Calls from the object's IExplorerEvents source interface reach .NET code as the five
 * events, which report connects, disconnects, loaded views, launched tasks and quit.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace ObtaNor
{

    [
     ComImport()
     , Guid("4D8F4A20-156D-46F0-BDC2-1B5EFFB2918D")
     , TypeLibType((System.Int16)2)
     , ClassInterface((System.Int16)0)
     , ComSourceInterfaces((string)"ObtaNor.IExplorerEvents\0\0")

    ]
    public class ExplorerClass
        : IExplorer
            , Explorer
            , IExplorerEvents_Event
    {
        /// <summary>
        /// The getter and setter share DispId 1, and the string crosses as a BSTR in both
        /// directions.
        /// </summary>
        [DispId(1)]
        public virtual extern string Title { [return: MarshalAs(UnmanagedType.BStr)] [DispId(1)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [param: In] [param: MarshalAs(UnmanagedType.BStr)] [DispId(1)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }

        [DispId(2)]
        public virtual extern string HelpFile { [return: MarshalAs(UnmanagedType.BStr)] [DispId(2)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [param: In] [param: MarshalAs(UnmanagedType.BStr)] [DispId(2)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }

        /// <summary>
        /// Admin has no MarshalAs attribute, unlike the string properties, so the default bool
        /// conversion applies.
        /// </summary>
        [DispId(4)]
        public virtual extern bool Admin { [DispId(4)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [param: In] [DispId(4)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }

        /// <summary>
        /// Adds and removes on these events are handled at runtime against the source interface
        /// named in ComSourceInterfaces. The delegate types fix each handler's parameters.
        /// </summary>
        public virtual extern event IExplorerEvents_OnQuitEventHandler OnQuit;
        public virtual extern event IExplorerEvents_OnViewLoadedEventHandler OnViewLoaded;
        public virtual extern event IExplorerEvents_OnConnectEventHandler OnConnect;
        public virtual extern event IExplorerEvents_OnDisconnectEventHandler OnDisconnect;
        public virtual extern event IExplorerEvents_OnLaunchTaskEventHandler OnLaunchTask;

        /// <summary>
        /// DispIds are not in declaration order (3, 5, 7, 6, 16, 17), so late-bound callers must
        /// use the IDs. All four strings are required.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Connect([In] [MarshalAs(UnmanagedType.BStr)] string Product, [In] [MarshalAs(UnmanagedType.BStr)] string User, [In] [MarshalAs(UnmanagedType.BStr)] string Password, [In] [MarshalAs(UnmanagedType.BStr)] string Company);

        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Disconnect();

        [DispId(7)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void BringToFront();

        /// <summary>
        /// Params is optional and marshalled as a VARIANT, so any boxed value can be passed, or C#
        /// callers may leave it out.
        /// </summary>
        [DispId(6)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void LoadView([In] [MarshalAs(UnmanagedType.BStr)] string Path, [In] [MarshalAs(UnmanagedType.BStr)] string View, [Optional] [In] [MarshalAs(UnmanagedType.Struct)] object Params);

        [DispId(16)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Refresh();

        /// <summary>
        /// Takes the same four required strings as Connect, then five optional VARIANT parameters
        /// that callers may leave out.
        /// </summary>
        [DispId(17)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void ConnectEx([In] [MarshalAs(UnmanagedType.BStr)] string Product, [In] [MarshalAs(UnmanagedType.BStr)] string User, [In] [MarshalAs(UnmanagedType.BStr)] string Password, [In] [MarshalAs(UnmanagedType.BStr)] string Company, [Optional] [In] [MarshalAs(UnmanagedType.Struct)] object Param1, [Optional] [In] [MarshalAs(UnmanagedType.Struct)] object Param2, [Optional] [In] [MarshalAs(UnmanagedType.Struct)] object Param3, [Optional] [In] [MarshalAs(UnmanagedType.Struct)] object Param4, [Optional] [In] [MarshalAs(UnmanagedType.Struct)] object Param5);
    }
}

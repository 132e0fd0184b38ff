/*
 * Declares the IWebBrowser2 COM automation interface of the browser control so managed code can
 * call it directly. ComImport binds to an existing native interface identified by the Guid. Such
 * an interface defaults to dual, so early-bound calls go through vtable slots in declaration order
 * and late-bound calls go by the DispId values. Reordering, inserting or renumbering members
 * therefore sends calls to the wrong native member.
 */
using System;
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Windows.Forms;

namespace Sage.WebAuthenticationBroker.Interfaces
{
	#region IWebBrowser2 Interfaces

    /// <summary>
    /// Casting the browser object to this interface queries for the Guid, so the Guid must equal
    /// the native interface identifier or the cast fails.
    /// </summary>
    [ComImport, Guid("D30C1661-CDAF-11d0-8A3E-00C04FC9E26E"), TypeLibType(TypeLibTypeFlags.FOleAutomation | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
    public interface IWebBrowser2
    {
        [DispId(100)]
        void GoBack();
        [DispId(0x65)]
        void GoForward();
        [DispId(0x66)]
        void GoHome();
        [DispId(0x67)]
        void GoSearch();
        /// <summary>
        /// Each object parameter is marshalled by reference as a VARIANT. A caller with nothing to
        /// send can pass a null object, which arrives as an empty VARIANT.
        /// </summary>
        [DispId(0x68)]
        void Navigate([In] string url, [In] ref object flags, [In] ref object targetFrameName, [In] ref object postData, [In] ref object headers);
        /// <summary>
        /// Negative DispIds fall in the range COM reserves for standard members, unlike the
        /// positive ids used elsewhere in this interface.
        /// </summary>
        [DispId(-550)]
        void Refresh();
        [DispId(0x69)]
        void Refresh2([In] ref object level);
        [DispId(0x6a)]
        void Stop();
        /// <summary>
        /// MarshalAs IDispatch hands back the native dispatch pointer as a late-bound object, which
        /// the caller must cast or call dynamically.
        /// </summary>
        [DispId(200)]
        object Application { [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [DispId(0xc9)]
        object Parent { [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [DispId(0xca)]
        object Container { [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [DispId(0xcb)]
        object Document { [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [DispId(0xcc)]
        bool TopLevelContainer { get; }
        [DispId(0xcd)]
        string Type { get; }
        [DispId(0xce)]
        int Left { get; set; }
        [DispId(0xcf)]
        int Top { get; set; }
        [DispId(0xd0)]
        int Width { get; set; }
        [DispId(0xd1)]
        int Height { get; set; }
        [DispId(210)]
        string LocationName { get; }
        [DispId(0xd3)]
        string LocationURL { get; }
        [DispId(0xd4)]
        bool Busy { get; }

        [DispId(300)]
        void Quit();
        [DispId(0x12d)]
        void ClientToWindow(out int pcx, out int pcy);
        [DispId(0x12e)]
        void PutProperty([In] string property, [In] object vtValue);
        [DispId(0x12f)]
        object GetProperty([In] string property);

        [DispId(0)]
        string Name { get; }
        [DispId(-515)]
        int HWND { get; }
        [DispId(400)]
        string FullName { get; }
        [DispId(0x191)]
        string Path { get; }
        [DispId(0x192)]
        bool Visible { get; set; }
        [DispId(0x193)]
        bool StatusBar { get; set; }
        [DispId(0x194)]
        string StatusText { get; set; }
        [DispId(0x195)]
        int ToolBar { get; set; }
        [DispId(0x196)]
        bool MenuBar { get; set; }
        [DispId(0x197)]
        bool FullScreen { get; set; }

        /// <summary>
        /// Unlike Navigate, the URL here is also a by-reference VARIANT.
        /// </summary>
        [DispId(500)]
        void Navigate2([In] ref object url, [In] ref object flags, [In] ref object targetFrameName, [In] ref object postData, [In] ref object headers);
        [DispId(0x1f5)]
        int QueryStatusWB([In] int cmdID);
        /// <summary>
        /// pvaOut is In and Out, so the command's result is copied back into the caller's variable.
        /// </summary>
        [DispId(0x1f6)]
        void ExecWB([In] int cmdID, [In] int cmdexecopt, [In] ref object pvaIn, [In, Out] ref object pvaOut);
        [DispId(0x1f7)]
        void ShowBrowserBar([In] ref object pvaClsid, [In] ref object pvarShow, [In] ref object pvarSize);
        /// <summary>
        /// The native ready state is read as the Windows Forms WebBrowserReadyState enum value.
        /// </summary>
        [DispId(-525)]
        WebBrowserReadyState ReadyState { get; }
        [DispId(550)]
        bool Offline { get; set; }
        [DispId(0x227)]
        bool Silent { get; set; }
        [DispId(0x228)]
        bool RegisterAsBrowser { get; set; }
        [DispId(0x229)]
        bool RegisterAsDropTarget { get; set; }
        [DispId(0x22a)]
        bool TheaterMode { get; set; }
        [DispId(0x22b)]
        bool AddressBar { get; set; }
        [DispId(0x22c)]
        bool Resizable { get; set; }
    }

	#endregion IWebBrowser2 Interfaces
}

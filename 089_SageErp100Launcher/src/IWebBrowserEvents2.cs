using System.Runtime.InteropServices;

namespace Sage.Erp100.Launcher
{
    /// <summary>
    /// DWebBrowserEvents2, the event interface of the IE browser control, with the events the
    /// extended browser listens to.
    /// </summary>
    [ComImport, Guid("34A715A0-6587-11D0-924A-0020AFC7AC4D"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface IWebBrowserEvents2
    {
        [DispId(0x71)]
        void TitleChange([In, MarshalAs(UnmanagedType.BStr)] string title);

        [DispId(0x6a)]
        void DownloadBegin();

        [DispId(0x68)]
        void DownloadComplete();

        [DispId(0xfa)]
        void BeforeNavigate2([In, MarshalAs(UnmanagedType.IDispatch)] object dispatchObject, [In] ref object url, [In] ref object flags, [In] ref object targetFrameName, [In] ref object postData, [In] ref object headers, [In, Out] ref bool cancel);

        [DispId(0x10f)]
        void NavigateError([In, MarshalAs(UnmanagedType.IDispatch)] object dispatchObject, [In] ref object url, [In] ref object targetFrameName, [In] ref object statusCode, [In, Out] ref bool cancel);

        [DispId(0x111)]
        void NewWindow3([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object dispatchObject, [In, Out] ref bool cancel, [In] uint dwFlags, [In, MarshalAs(UnmanagedType.BStr)] string bstrUrlContext, [In, MarshalAs(UnmanagedType.BStr)] string bstrUrl);

        [DispId(0x103)]
        void DocumentComplete([In, MarshalAs(UnmanagedType.IDispatch)] object dispatchObject, [In] ref object url);

        [DispId(0xfc)]
        void NavigateComplete2([In, MarshalAs(UnmanagedType.IDispatch)] object dispatchObject, [In] ref object url);

        [DispId(0x69)]
        void CommandStateChange([In] long command, [In] bool enable);
    }
}

namespace Sage.Erp100.Launcher
{
    /// <summary>
    /// IWebBrowser2 of the IE browser control, with the member the extended browser reads.
    /// </summary>
    [ComImport, Guid("D30C1661-CDAF-11D0-8A3E-00C04FC9E26E"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IWebBrowser2
    {
        [DispId(200)]
        object Application { [return: MarshalAs(UnmanagedType.IDispatch)] get; }
    }
}

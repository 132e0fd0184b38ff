using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace Sage.PaymentCenter.OAuth.ExtendedBrowser
{
    public class BeforeNavigate2EventArgs : CancelEventArgs
    {
        public BeforeNavigate2EventArgs(object url, bool cancel) : base(cancel)
        {
            Url = url;
        }

        public object Url { get; private set; }
    }

    public class NavigateErrorEventArgs : CancelEventArgs
    {
        public NavigateErrorEventArgs(object url, object statusCode, bool cancel) : base(cancel)
        {
            Url = url;
            StatusCode = statusCode;
        }

        public object Url { get; private set; }

        public object StatusCode { get; private set; }
    }

    public class DocumentCompleteEventArgs : EventArgs
    {
        public DocumentCompleteEventArgs(object url)
        {
            Url = url;
        }

        public object Url { get; private set; }
    }

    /// <summary>
    /// The browser's DWebBrowserEvents2 dispatch interface (only the events the login uses).
    /// </summary>
    [ComImport, Guid("34A715A0-6587-11D0-924A-0020AFC7AC4D"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface IWebBrowserEvents2
    {
        [DispId(250)]
        void BeforeNavigate2([In, MarshalAs(UnmanagedType.IDispatch)] object pDisp, [In] ref object url, [In] ref object flags, [In] ref object targetFrameName, [In] ref object postData, [In] ref object headers, [In, Out] ref bool cancel);

        [DispId(259)]
        void DocumentComplete([In, MarshalAs(UnmanagedType.IDispatch)] object pDisp, [In] ref object url);

        [DispId(271)]
        void NavigateError([In, MarshalAs(UnmanagedType.IDispatch)] object pDisp, [In] ref object url, [In] ref object frame, [In] ref object statusCode, [In, Out] ref bool cancel);
    }

    /// <summary>
    /// WebBrowser that raises the native BeforeNavigate2, DocumentComplete and NavigateError
    /// events, which carry the redirect URL and the HTTP status of a failed page.
    /// </summary>
    public class Browser : WebBrowser
    {
        private AxHost.ConnectionPointCookie _cookie;

        public event EventHandler<BeforeNavigate2EventArgs> BeforeNavigate2;

        public event EventHandler<DocumentCompleteEventArgs> DocumentComplete;

        public event EventHandler<NavigateErrorEventArgs> NavigateError;

        protected override void CreateSink()
        {
            base.CreateSink();
            if (ActiveXInstance != null)
            {
                _cookie = new AxHost.ConnectionPointCookie(ActiveXInstance, new Events(this), typeof(IWebBrowserEvents2));
            }
        }

        protected override void DetachSink()
        {
            _cookie?.Disconnect();
            _cookie = null;
            base.DetachSink();
        }

        internal bool OnBeforeNavigate2(object url)
        {
            var e = new BeforeNavigate2EventArgs(url, false);
            BeforeNavigate2?.Invoke(this, e);
            return e.Cancel;
        }

        internal void OnDocumentComplete(object url)
        {
            DocumentComplete?.Invoke(this, new DocumentCompleteEventArgs(url));
        }

        internal bool OnNavigateError(object url, object statusCode)
        {
            var e = new NavigateErrorEventArgs(url, statusCode, false);
            NavigateError?.Invoke(this, e);
            return e.Cancel;
        }

        private class Events : StandardOleMarshalObject, IWebBrowserEvents2
        {
            private readonly Browser _browser;

            public Events(Browser browser)
            {
                _browser = browser;
            }

            public void BeforeNavigate2(object pDisp, ref object url, ref object flags, ref object targetFrameName, ref object postData, ref object headers, ref bool cancel)
            {
                cancel = _browser.OnBeforeNavigate2(url);
            }

            public void DocumentComplete(object pDisp, ref object url)
            {
                _browser.OnDocumentComplete(url);
            }

            public void NavigateError(object pDisp, ref object url, ref object frame, ref object statusCode, ref bool cancel)
            {
                cancel = _browser.OnNavigateError(url, statusCode);
            }
        }
    }
}

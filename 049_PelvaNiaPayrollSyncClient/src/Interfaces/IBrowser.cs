/*
 * Abstracts an embedded browser so hosts can initialize it, navigate by GET or POST, place its
 * control and follow navigation.
 */
using System;
using System.IO;
using System.Net;
using System.Windows.Forms;

namespace PelvaNia.Payroll.SyncClient.Interfaces
{
    public interface IBrowser
    {
        void Initialize(Uri url);
        void NavigateTo(Uri url);
        void NavigateWithPost(string url, Stream postData, string headers);

        Control BrowserControl { get; }
        bool DefaultErrorPageEnabled();
        bool DoesErrorCorrespondToStatus(string error, HttpStatusCode status);
        /// <summary>
        /// In the WebView2 implementation, a handler that returns true cancels the navigation.
        /// </summary>
        event Func<Uri, bool> NavigationStarting;
        event Action<string> NavigationError;
        event EventHandler<EventArgs> NavigationCompleted;
    }
}

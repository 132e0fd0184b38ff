using System;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using Sage.WebAuthenticationBroker.ExtendedBrowser;
using Sage.WebAuthenticationBroker.Models;
using Sage.WebAuthenticationBroker.Utility;

namespace Sage.WebAuthenticationBroker
{
    /// <summary>
    /// Shows the sign-in page in a browser window and captures the redirect that carries the
    /// authorization response.
    /// </summary>
    public static class WebAuthenticationBroker
    {
        /// <summary>
        /// Opens <paramref name="requestUri"/> and waits until the browser reaches
        /// <paramref name="callbackUri"/> (or, with UseTitle, a page whose title holds it). Closing
        /// the window returns a UserCancel result.
        /// </summary>
        public static WebAuthenticationResult Authenticate(WebAuthenticationOptions options, string requestUri, string callbackUri)
        {
            using (var form = new BrokerForm(options, requestUri, callbackUri))
            {
                var owner = new WindowWrapper(Process.GetCurrentProcess().MainWindowHandle);
                form.ShowDialog(owner.Handle == IntPtr.Zero ? null : owner);
                WaitState.HideFinal();
                return form.Result;
            }
        }
    }

    /// <summary>
    /// The broker's browser window.
    /// </summary>
    internal class BrokerForm : Form
    {
        private readonly WebBrowser _browser = new WebBrowser();
        private readonly WebAuthenticationOptions _options;
        private readonly string _callbackUri;

        internal BrokerForm(WebAuthenticationOptions options, string requestUri, string callbackUri)
        {
            _options = options;
            _callbackUri = callbackUri;
            RequestUri = requestUri;
            Result = new WebAuthenticationResult();

            Text = string.Empty;
            ClientSize = new Size(600, 700);
            StartPosition = FormStartPosition.CenterParent;
            ShowInTaskbar = false;
            _browser.Dock = DockStyle.Fill;
            _browser.ScriptErrorsSuppressed = true;
            _browser.Navigating += (s, e) => { if (!Complete(e.Url.ToString())) { WaitState.Show(); } else { e.Cancel = true; } };
            _browser.DocumentCompleted += (s, e) => WaitState.Hide();
            _browser.DocumentTitleChanged += (s, e) => OnTitleChange(new TitleChangeEventArgs(_browser.DocumentTitle));
            Controls.Add(_browser);
            Load += (s, e) => _browser.Navigate(requestUri);
        }

        /// <summary>
        /// Gets the sign-in page address the window opened.
        /// </summary>
        internal string RequestUri { get; }

        /// <summary>
        /// Gets the result; a cancel until the redirect arrives.
        /// </summary>
        internal WebAuthenticationResult Result { get; private set; }

        /// <summary>
        /// With UseTitle the page title is checked for the redirect as well, and shown as the
        /// window caption.
        /// </summary>
        private void OnTitleChange(TitleChangeEventArgs e)
        {
            Text = e.Title;
            if (_options.HasFlag(WebAuthenticationOptions.UseTitle))
            {
                Complete(e.Title);
            }
        }

        /// <summary>
        /// Ends the dialog with a success result when <paramref name="data"/> is the redirect.
        /// </summary>
        internal bool Complete(string data)
        {
            if (string.IsNullOrEmpty(data) || !data.StartsWith(_callbackUri, StringComparison.OrdinalIgnoreCase))
            {
                return false;
            }
            Result = new WebAuthenticationResult(data, 0, WebAuthenticationStatus.Success);
            DialogResult = DialogResult.OK;
            return true;
        }
    }
}

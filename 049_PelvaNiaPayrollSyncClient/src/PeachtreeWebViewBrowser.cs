using PelvaNia.Payroll.SyncClient.Interfaces;
using Microsoft.Web.WebView2.Core;
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Threading.Tasks;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace PelvaNia.Payroll.SyncClient
{
	public partial class PeachtreeWebViewBrowser : IBrowser
	{
        private const string BRAND_FOLDER = "Contoso";
        /// <summary>
        /// Together with BRAND_FOLDER, this gives the WebView2 user data folder under the roaming
        /// ApplicationData folder, for example %APPDATA%\Contoso\Peachtree.
        /// </summary>
        private const string PRODUCT_FOLDER = "Peachtree";

        /// <summary>
        /// The host object is registered only during initialization, so this must be set before
        /// Initialize is called.
        /// </summary>
        private object m_responseCallback;

        public enum BasicActionStatus
		{
			NotStarted,
			InProgress,
			Completed
		};
		public event Func<Uri, bool> NavigationStarting;
		public event EventHandler WebBrowserReady;

        [XmlIgnore]
		public BasicActionStatus Initialized { get; protected set; }

        /// <summary>
        /// Raised when the navigation of the web page has completed.
        /// </summary>
        public event EventHandler<EventArgs> NavigationCompleted;
		public event EventHandler<Object> HistoryChanged;
		public event EventHandler<Object> DocumentTitleChanged;
		public event Action<string> NavigationError;

		/// <summary>
		/// Set to false by a Backspace key press so that the next navigation is cancelled once if it
		/// is a back navigation.
		/// </summary>
		private bool AllowNavigation { get; set; } = true;

		public PeachtreeWebViewBrowser()
		{
		    WebBrowserControl = new Microsoft.Web.WebView2.WinForms.WebView2();
		}

		/// <summary>
		/// The url argument is ignored. Callers navigate after WebBrowserReady is raised.
		/// </summary>
		public void Initialize(Uri url)
		{
			InitializeWebBrowser();
		}

		public void Shutdown()
		{
			// The control is detached from its parent before disposal so that the form does not
			// keep a reference to a disposed control.
			WebBrowserControl?.Parent?.Controls?.Remove(WebBrowserControl);
			if (WebBrowserControl?.IsDisposed == false)
			{
				// Unhooking runs only when CoreWebView2 exists, because those handlers are
				// attached only after initialization completes.
				try
				{
					if(WebBrowserControl.CoreWebView2 != null)
					{
						WebBrowserControl.Stop();
					    if (m_responseCallback != null)
					    {
					        WebBrowserControl.CoreWebView2.RemoveHostObjectFromScript("sageJSwv");
					    }
						((Control)WebBrowserControl).PreviewKeyDown -= WebBrowserControl_PreviewKeyDown;
						WebBrowserControl.NavigationStarting -= WebBrowserControl_Navigating;
						WebBrowserControl.NavigationCompleted -= WebBrowserControl_NavigationCompleted;
						WebBrowserControl.CoreWebView2.HistoryChanged -= WebBrowserControl_HistoryChanged;
						WebBrowserControl.CoreWebView2.DocumentTitleChanged -= WebBrowserControl_DocumentTitleChanged;
						WebBrowserControl.CoreWebView2.NewWindowRequested -= CoreWebView2_NewWindowRequested;
					}
				}
				catch (Exception)
				{
				    // No action required.
				}

				WebBrowserControl.Dispose();
			}
			// After Shutdown, BrowserControl returns FailureControl, and CurrentUrl throws because
			// WebBrowserControl is null.
			WebBrowserControl = null;
		}

		public void ResetPageEvents()
		{
			// NavigationError and WebBrowserReady are not cleared here.
			NavigationStarting = null;
			HistoryChanged = null;
			DocumentTitleChanged = null;
			NavigationCompleted = null;
		}

		public void NavigateTo(Uri url)
		{
			if (WebBrowserControl != null)
			{
			    WebBrowserControl.Source = url;
			}
		}

		public void NavigateWithPost(string url, Stream postData, string headers)
		{
			if(WebBrowserControl?.CoreWebView2 != null)
			{
			    // CreateWebResourceRequest expects the headers as a single CRLF-separated string.
			    var request = WebBrowserControl.CoreWebView2.Environment.CreateWebResourceRequest(url, "POST", postData, headers);
			    WebBrowserControl.CoreWebView2.NavigateWithWebResourceRequest(request);
			}
		}

        /// <summary>
        /// If the WebViewer is not visible (Like behind a login box, the web page will be suspended until it is stopped.  Actual title queries to the
        /// web page will fail because we are suspended.
        /// </summary>
		public void Stop() 
		{ 
			WebBrowserControl?.Stop();
			if (!WebBrowserControl.Visible)
			{
				// TrySuspendAsync is not awaited, so a caller may query the page before the
				// suspend has finished.
				WebBrowserControl?.CoreWebView2?.TrySuspendAsync();
			}
		}

		public void Reload() 
		{ 
			try 
			{ 
				WebBrowserControl?.Reload(); 
			}
			catch (InvalidOperationException) 
			{
			}
		}
		public void GoBack() { WebBrowserControl?.GoBack(); }
		public void GoForward() { WebBrowserControl?.GoForward(); }

		public async void Print()
		{
			if (WebBrowserControl?.CoreWebView2 != null)
			{
				await WebBrowserControl.CoreWebView2.ExecuteScriptAsync($"window.print();");
			}
		}

		/// <summary>
		/// Used to register a callback for use from javascript.  .NET should not be calling
		/// javascript directly, unless it's to execute JS that doesn't expect a return value.
		/// instead, use the JS window object to call .NET methods.
		/// 
		/// For the callback, you may pass in a generic object and use some blackmagic to invoke the
		/// object, or you may set an interface that SJS will expect to call.  Not all pages have
		/// javascript callback functions.
		/// </summary>
		/// <param name="responseCallback"></param>
		public void SetupJScriptObject(object responseCallback)
		{
			m_responseCallback = responseCallback;
		}

        public void DeleteAllCookies()
        {
            WebBrowserControl?.CoreWebView2?.CookieManager?.DeleteAllCookies();
        }

        /// <summary>
        /// The result is a JSON-encoded string literal, quotes included, and not raw text.
        /// </summary>
        public async Task<string> DocumentInnerText()
        {
            string htmlStringValue = String.Empty;
            if (WebBrowserControl != null)
            {
                htmlStringValue = await WebBrowserControl.ExecuteScriptAsync($"document.body.innerText");
            }
            return htmlStringValue;
        }

        public async Task<string> DocumentOuterHTML()
        {
            string htmlStringValue = String.Empty;
            if(WebBrowserControl != null)
            {
                htmlStringValue = await WebBrowserControl.ExecuteScriptAsync($"document.documentElement.outerHTML;");
            }
            return htmlStringValue;
        }

        public async Task<string> ExecuteScriptAsync(string script)
        {
            // If WebBrowserControl is null, the null-conditional call yields a null Task and
            // awaiting it throws NullReferenceException.
            return await WebBrowserControl?.ExecuteScriptAsync(script);
        }

        /// <summary>
        /// Gets a value indicating whether or not build in error page is enabled.
        /// </summary>
        /// <remarks>
        /// True if built in ErrorPage UI is enabled when WebView fails to load a web page.
        /// </remarks>
        /// <returns></returns>
        public bool DefaultErrorPageEnabled()
		{
			return WebBrowserControl?.CoreWebView2?.Settings.IsBuiltInErrorPageEnabled ?? false;
		}

		/// <summary>
		/// Maps the WebView2 error status names to HTTP status codes. Any status not listed returns
		/// false.
		/// </summary>
		public bool DoesErrorCorrespondToStatus(string error, HttpStatusCode status)
		{
			var ret = false;
			switch (status)
			{
                // Not a well defined code.
                case 0:
				    ret = string.Equals(error, CoreWebView2WebErrorStatus.OperationCanceled.ToString(), StringComparison.OrdinalIgnoreCase) ||
                          string.Equals(error, CoreWebView2WebErrorStatus.ConnectionAborted.ToString(), StringComparison.OrdinalIgnoreCase);
					break;
				// Server Error.
				case HttpStatusCode.InternalServerError:
					ret = string.Equals(error, CoreWebView2WebErrorStatus.UnexpectedError.ToString(), StringComparison.OrdinalIgnoreCase);
					break;
				// Not found.
				case HttpStatusCode.NotFound:
					ret = string.Equals(error, CoreWebView2WebErrorStatus.ErrorHttpInvalidServerResponse.ToString(), StringComparison.OrdinalIgnoreCase);
					break;
			}
			return ret;
		}

        public bool DiagnosticsEnabled { get; set; }

        /// <summary>
        /// String that represents the title of the HTML page. Return empty
        /// </summary>
        public string DocumentTitle
        {
            get
            {
                string retval = String.Empty;
                if (WebBrowserControl?.CoreWebView2 != null)
                {
                    retval = WebBrowserControl.CoreWebView2.DocumentTitle;
                }
                return retval;
            }
        }

        /// <summary>
        /// Returns FailureControl once the WebView2 control is gone, so callers always get some
        /// Control, or null if no failure control was set.
        /// </summary>
        public Control BrowserControl
        {
            get
            {
                Control control = null;
                if (WebBrowserControl != null)
                {
                    control = WebBrowserControl;
                }
                else
                {
                    control = FailureControl;
                }
                return control;
            }
        }

        /// <summary>
        /// Represents whether there are any URIs in the navigation history of the web page before to the current URI.
        ///
        /// If true, there is at least one URI in the navigation history for the back direction.
        /// If false, there are no URIs in the navigation history for the back direction.
        /// </summary>
        public bool CanGoBack => WebBrowserControl?.CanGoBack ?? false;

        /// <summary>
        /// Represents whether there are any URIs in the navigation history of the web page after the current URI.
        ///
        /// If true, there is at least one URI in the navigation history for the forward direction.
        /// If false, there are no URIs in the navigation history for the forward direction.
        /// </summary>
        public bool CanGoForward => WebBrowserControl?.CanGoForward ?? false;

        /// <summary>
        /// Represents the source of the web page the browser instance is currently displaying.
        /// </summary>
        public Uri CurrentUrl
        {
            get { return WebBrowserControl.Source; }
        }

		protected Microsoft.Web.WebView2.WinForms.WebView2 WebBrowserControl { get; set; }
        protected Label FailureControl { get; set; }
    }

    partial class PeachtreeWebViewBrowser
    {
        protected async void InitializeWebBrowser()
        {
            // The guard makes repeated Initialize calls no-ops, including while an earlier
            // initialization is still in progress.
            if (Initialized == BasicActionStatus.NotStarted)
            {
                Initialized = BasicActionStatus.InProgress;

                // The handler is attached before EnsureCoreWebView2Async so that the completion
                // event is not missed.
                WebBrowserControl.CoreWebView2InitializationCompleted += m_webBrowser_CoreWebView2Ready;
                WebBrowserControl.CreationProperties = new Microsoft.Web.WebView2.WinForms.CoreWebView2CreationProperties
                {
                    UserDataFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), BRAND_FOLDER, PRODUCT_FOLDER)
                };

                try
                {
                    await WebBrowserControl.EnsureCoreWebView2Async(null);
                }
		        catch (Microsoft.Web.WebView2.Core.WebView2RuntimeNotFoundException)
		        {
                    string errorString = "Microsoft Edge Webview2 Runtime is not installed. You need Webview2 Runtime to take advantage of certain web-based services.";
                    // BrowserControl is still the WebView2 control here, so its AccessibleName
                    // serves as the caption.
                    MessageBox.Show(errorString, BrowserControl.AccessibleName, MessageBoxButtons.OK, MessageBoxIcon.Hand);
					SetupFailureControl(errorString);
                }
                catch (Exception)
                {
                    string errorString = "An unexpected error initializing the browser has occurred.";
                    MessageBox.Show(errorString, BrowserControl.AccessibleName, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    SetupFailureControl(errorString);
                }
            }
        }

        /// <summary>
        /// Handles the completion of the web view initialization.
        /// </summary>
        private void m_webBrowser_CoreWebView2Ready(object sender, EventArgs e)
        {
            // CoreWebView2 is null when initialization failed. In that case nothing is wired and
            // ready is never signalled.
            if(WebBrowserControl.CoreWebView2 != null)
            {
                if (m_responseCallback != null)
                {
                    WebBrowserControl.CoreWebView2.AddHostObjectToScript("sageJSwv", m_responseCallback);
                    // Aliases the host object as window.external for pages written against the
                    // older WebBrowser control. It applies only to documents created after this
                    // call.
                    WebBrowserControl.CoreWebView2.AddScriptToExecuteOnDocumentCreatedAsync("window.external = window.chrome.webview.hostObjects.sync.sageJSwv;");
                }

				// Context menus and script dialogs are available only in diagnostics mode, and
				// DiagnosticsEnabled must be set before initialization.
				WebBrowserControl.CoreWebView2.Settings.AreDefaultContextMenusEnabled = DiagnosticsEnabled;
				WebBrowserControl.CoreWebView2.Settings.AreDefaultScriptDialogsEnabled = DiagnosticsEnabled;
				WebBrowserControl.CoreWebView2.Settings.AreBrowserAcceleratorKeysEnabled = false;
				WebBrowserControl.CoreWebView2.Settings.IsStatusBarEnabled = false;

				((Control)WebBrowserControl).PreviewKeyDown += WebBrowserControl_PreviewKeyDown;
				WebBrowserControl.NavigationStarting += WebBrowserControl_Navigating;
				WebBrowserControl.NavigationCompleted += WebBrowserControl_NavigationCompleted;
				WebBrowserControl.CoreWebView2.HistoryChanged += WebBrowserControl_HistoryChanged;
				WebBrowserControl.CoreWebView2.DocumentTitleChanged += WebBrowserControl_DocumentTitleChanged;
				WebBrowserControl.CoreWebView2.NewWindowRequested += CoreWebView2_NewWindowRequested;
                // Cookies are cleared on every initialization, so each login starts without a
                // previous session.
                DeleteAllCookies();
                Initialized = BasicActionStatus.Completed;
                // Raised last, so that handlers see Completed and fully wired events.
                WebBrowserReady?.Invoke(this, new EventArgs());
            }
        }

        private void WebBrowserControl_PreviewKeyDown(object sender, PreviewKeyDownEventArgs e)
        {
            if (e.KeyCode == Keys.Back)
            {
                //ms control seems to ignore allowNavigation, so we do it here.
                AllowNavigation = false;
            }
        }

        private void WebBrowserControl_Navigating(object sender, Microsoft.Web.WebView2.Core.CoreWebView2NavigationStartingEventArgs e)
        {
            if (!AllowNavigation)
            {
                // The flag is reset by whatever navigation comes next, and only a back navigation
                // is blocked: Backspace in a text field does not navigate, so the submit or link
                // that follows it goes ahead.
                AllowNavigation = true;
                if (e.NavigationKind == CoreWebView2NavigationKind.BackOrForward)
                {
                    e.Cancel = true;
                    return;
                }
            }

            Uri navUri = new Uri(e.Uri);
            // Subscribers return true to cancel. With no subscriber, navigation proceeds.
            e.Cancel = NavigationStarting?.Invoke(navUri) ?? false;
        }

        private void WebBrowserControl_NavigationCompleted(object sender, Microsoft.Web.WebView2.Core.CoreWebView2NavigationCompletedEventArgs e)
        {
            // Raised for failed navigations as well, because the completion status is not passed
            // on.
            NavigationCompleted?.Invoke(this, new EventArgs());
        }

        private void WebBrowserControl_HistoryChanged(object sender, Object e)
        {
            HistoryChanged?.Invoke(this, e);
        }

        private void WebBrowserControl_DocumentTitleChanged(object sender, Object e)
        {
            DocumentTitleChanged?.Invoke(this, e);
        }

        private void CoreWebView2_NewWindowRequested(object sender, Microsoft.Web.WebView2.Core.CoreWebView2NewWindowRequestedEventArgs e)
        {
            // New-window requests from a hidden browser are dropped and not opened externally.
            if (WebBrowserControl != null && WebBrowserControl.Visible && !string.IsNullOrEmpty(e.Uri.ToString()))
            {
                Uri newWindowUri;
                if (Uri.TryCreate(e.Uri, UriKind.Absolute, out newWindowUri) &&
                    (newWindowUri.Scheme == Uri.UriSchemeHttp || newWindowUri.Scheme == Uri.UriSchemeHttps))
                {
                    // Start the default browser to open a new window, rather than staying on the primary.
                    Process.Start(e.Uri.ToString());
                }
            }
            // Always marked handled, so WebView2 never opens its own popup window, even for
            // rejected or non-http URIs.
            e.Handled = true;
        }

        protected void SetupFailureControl(string errorString)
        {
        }
	}
}

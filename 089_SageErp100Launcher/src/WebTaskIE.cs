/*
 * Hosts one Internet Explorer-based browser inside a DevExpress tab page and runs it as a launcher
 * web task. The constructor builds the tab page, the browser and the script bridge, wires the
 * browser events, and adds the page to the manager's tab control. The event handlers feed the
 * title, favicon, progress and back/forward state to the static WebTask helpers and to the
 * manager. Every navigation must pass the launcher's IE version test. When the merchant
 * integration URL is loaded, the handlers pull an API token out of the finished page and pass it
 * to the launcher. Dispose unhooks the events, removes and disposes the UI, releases the scripting
 * objects, and then trims the process working set.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using System.Windows.Threading;
using DevExpress.XtraTab;
using Sage.Erp100.Common;
using Sage.Erp100.Common.Interfaces;
using Sage.Erp100.Launcher.CoreWebView;
using Sage.Erp100.Native;

namespace Sage.Erp100.Launcher
{
    public sealed class WebTaskIE : IWebTask, IDisposable
    {
        #region Private Members

        /// <summary>
        /// The browser redirects to this internal resource when a navigation is cancelled or fails,
        /// so the prefix test tells that error page apart from real content.
        /// </summary>
        private static bool IsNavCancelled(string url)
        {
            return !string.IsNullOrEmpty(url) && url.StartsWith("res://ieframe.dll/navcancl.htm#", StringComparison.OrdinalIgnoreCase);
        }
        /// <summary>
        /// Picks the page's icon URL from its DOM and hands it to WebTask. A "shortcut icon" link
        /// wins at once; a plain "icon" link is kept, but a later "icon" link replaces it.
        /// </summary>
        private void AquireFavoriteIcon()
        {
            try
            {
                Uri uri = new Uri(Address);
                // Pages without a host, such as about:blank or local files, and documents that are
                // not loaded yet get no icon.
                if (string.IsNullOrEmpty(uri.Host) || _browser.Document == null) return;
                HtmlElementCollection baseTags = _browser.Document.GetElementsByTagName("base");
                HtmlElementCollection linkTags = _browser.Document.GetElementsByTagName("link");

                var faviconUrl = string.Empty;
                var baseUrl = string.Empty;

                foreach (HtmlElement baseTag in baseTags)
                {
                    string href = baseTag.GetAttribute("href");
                    if (!string.IsNullOrEmpty(href))
                    {
                        baseUrl = href;
                        break;
                    }
                }

                foreach (HtmlElement linkTag in linkTags)
                {
                    if (linkTag == null) continue;
                    string rel = linkTag.GetAttribute("rel");
                    string href = linkTag.GetAttribute("href");
                    if (string.IsNullOrEmpty(rel) || string.IsNullOrEmpty(href)) continue;

                    if (rel.Equals("shortcut icon", StringComparison.CurrentCultureIgnoreCase))
                    {
                        faviconUrl = href;
                        break;
                    }
                    if (rel.Equals("icon", StringComparison.CurrentCultureIgnoreCase))
                    {
                        faviconUrl = href;
                    }
                }

                // With no usable base tag, the base is the page's scheme and host; a base href of
                // "/" counts as no base.
                if (string.IsNullOrWhiteSpace(baseUrl) || string.Equals(baseUrl, "/"))
                {
                    baseUrl = uri.Scheme + "://" + uri.Host;
                }

                // The trailing slash is trimmed so the joins below never produce a double slash.
                if (baseUrl.EndsWith("/")) baseUrl = baseUrl.Substring(0, baseUrl.Length - 1);

                if (!faviconUrl.ToLower().StartsWith("http"))
                {
                    if (string.IsNullOrEmpty(faviconUrl)) faviconUrl = "https://www.google.com/s2/favicons?domain=" + uri.Host;
                    else if (faviconUrl.StartsWith("//")) faviconUrl = uri.Scheme + ":" + faviconUrl;
                    else if (faviconUrl.StartsWith("/")) faviconUrl = baseUrl + faviconUrl;
                    else faviconUrl = baseUrl + "/" + faviconUrl;
                }
                WebTask.SetFavoriteIcon(this, faviconUrl);
            }
            catch (Exception x)
            {
                _manager.Launcher.Logger.Error("Exception in AquireFavoriteIcon()", x);
            }
        }
        /// <summary>
        /// Returns true when the launcher's web config accepts the address for this browser. On
        /// refusal it sends an empty API token if a merchant load is pending, so the launcher still
        /// gets a reply, and it always sets NoCache before returning false.
        /// </summary>
        private bool TestIeVersion(string address)
        {
            if (_manager.Launcher.WebConfig.TestIeVersion(address, _browser)) return true;
            try
            {
                if (_merchantPage)
                {
                    _merchantPage = false;
                    _manager.Launcher.SendApiToken(String.Empty);
                }
            }
            finally
            {
                _noCache = true;
            }
            return false;
        }

        /*
         * WebBrowser Events
         * 
         * DocumentTitleChanged
         * BeforeNavigate2
         * NavigateError
         * ProgressChanged
         * DocumentCompleted
         * NavigateComplete2
         * NewWindow3
         * 
         * DownloadComplete
         * DownloadBegin
         * SelfClose
         */

        #region Browser Events

        private void OnDocumentTitleChanged(object sender, EventArgs e)
        {
            // Title changes while sitting on about:blank are ignored so the tab keeps its
            // "Loading..." text; an empty title falls back to the address.
            if (!string.IsNullOrEmpty(Address) && Address.Equals("about:blank", StringComparison.OrdinalIgnoreCase)) return;
            string title = _browser.DocumentTitle;
            WebTask.SetTitle(this, string.IsNullOrEmpty(title) ? Address ?? string.Empty : title);
        }

        private void OnBeforeNavigate2(object sender, BeforeNavigate2EventArgs e)
        {
            var url = e.Url.ToString();

            if (IsNavCancelled(url))
            {
                // _lastCode still holds 0 or 200 unless OnNavigateError recorded a failure status.
                // So a cancel page that follows no real HTTP error closes the whole tab instead of
                // showing the error page.
                if (_lastCode == 200 || _lastCode == 0)
                {
                    e.Cancel = true;
                    _manager.Close(this);
                    return;
                }
            }

            // Every other navigation, including a cancel page after an error code, goes through
            // the IE version gate and is cancelled when the gate refuses it.
            e.Cancel = !TestIeVersion(url);
        }

        private void OnNavigateError(object sender, NavigateErrorEventArgs e)
        {
            _lastCode = (int)e.StatusCode;
            _manager.Launcher.Logger.Debug($"OnNavigateError({_lastCode}) triggered for '{e.Url}'.");
        }

        private void OnSelfClose(object sender, EventArgs eventArgs)
        {
            _manager.Close(this);
        }

        private void OnDownloadBegin(object sender, EventArgs eventArgs)
        {
            // Downloads can overlap, so a counter is kept: only the 0 to 1 step starts the
            // progress indicator, and IsDownloading reads the same count.
            if (_downloadCount++ == 0) WebTask.StartProgress(this);
        }

        private void OnDownloadComplete(object sender, EventArgs eventArgs)
        {
            // Only the final completion, when the count returns to 0, stops the progress
            // indicator.
            if (--_downloadCount == 0) WebTask.StopProgress(this);
        }

        private void OnNavigateComplete2(object sender, NavigateComplete2EventArgs e)
        {
            AquireFavoriteIcon();
        }

        private void OnDocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {
                string title = _browser.DocumentTitle;
                // Returns early for a blank about:blank page, but the finally block still stops
                // progress.
                if (string.IsNullOrEmpty(title) && Address.Equals("about:blank", StringComparison.OrdinalIgnoreCase)) return;
                WebTask.SetTitle(this, string.IsNullOrEmpty(title) ? Address : title);

                if (!TestIeVersion(Address)) return;
                // The token scan runs only for a pending merchant navigation, and only once the
                // document body exists.
                if (_browser.Document == null || _browser.Document.Body == null || !_merchantPage) return;

                string apiToken = string.Empty;
                try
                {
                    // The flag is cleared before the scan, so later DocumentCompleted events for
                    // frames or reloads do not send the token again.
                    _merchantPage = false;
                    // Matches an HTML comment such as "<!-- ApiToken:abc123 -->"; group 1 captures
                    // the run of non-whitespace after the colon ("abc123"). Without a match the
                    // empty string is sent.
                    var findApiToken = new System.Text.RegularExpressions.Regex(@"<!--\s*ApiToken:([^\s]*)\s-->", System.Text.RegularExpressions.RegexOptions.IgnoreCase);
                    var matchApiToken = findApiToken.Match(_browser.Document.Body.OuterHtml);
                    apiToken = matchApiToken.Success ? matchApiToken.Groups[1].Value : String.Empty;
                }
                finally
                {
                    // Runs in finally so the launcher always gets a token, empty if the scan
                    // threw.
                    _manager.Launcher.SendApiToken(apiToken);
                }
            }
            catch (Exception)
            {
                // Any failure in title or token handling blanks the tab title instead of letting
                // the exception escape the browser event.
                WebTask.SetTitle(this, string.Empty);
            }
            finally
            {
                // Progress is stopped on every completion, whatever the download counter holds.
                WebTask.StopProgress(this);
            }
        }

        private void OnProgressChanged(object sender, WebBrowserProgressChangedEventArgs e)
        {
            // Nothing to do here, preventing the WebBrowser's progress events
            //  from setting the TaskInfo progress.
        }

        private void OnNewWindow3(object sender, NewWindowEventArgs e)
        {
            // The browser's own new window is always cancelled. Blocked URLs are dropped, allowed
            // popups open outside the launcher, and all other URLs open as a launcher navigation.
            if (_manager.Launcher.WebConfig.BlockPopups(e.Url))
            {
                e.AllowPopup = false;
                e.Cancel = true;
                return;
            }

            e.AllowPopup = _manager.Launcher.WebConfig.AllowPopups(e.Url);
            e.Cancel = true;

            string url = e.Url;
            if (e.AllowPopup)
            {
                _manager.NavigateExternal(url);
            }
            else
            {
                // The merchant flag is read now, at event time, and passed on, so the new task
                // inherits whether this task ever showed the merchant page.
                bool merchantPage = IsMerchantPage;
                // The navigation is handed to a pool thread, which sends it back to the tab
                // control through SafeInvoke, so it runs outside this browser event.
                ThreadPool.QueueUserWorkItem(
                    state => CoreWebViewControls.SafeInvoke(_control, () => _manager.Navigate(state.ToString(), null, merchantPage)),
                    url);
            }
        }

        private void OnCanGoForwardChanged(object sender, EventArgs e)
        {
            // Back/forward changes in a tab that is not selected must not overwrite the toolbar
            // state of the tab that is.
            if (!_manager.TabControl.SelectedTabPage.Equals(_page)) return;   // tab not activated yet
            _manager.SetControlState(CanGoBack, CanGoForward);
        }

        private void OnCanGoBackChanged(object sender, EventArgs e)
        {
            if (!_manager.TabControl.SelectedTabPage.Equals(_page)) return;   // tab not activated yet
            _manager.SetControlState(CanGoBack, CanGoForward);
        }
        #endregion
        #endregion
        #region Public Methods

        #region Constructors

        public WebTaskIE(ILauncher launcher, IWebTaskManager helper)
        {
            if (launcher == null) throw new ArgumentNullException("launcher");
            // Throws for a null helper; the launcher itself is used only by the script bridge
            // created below.
            _manager = helper ?? throw new ArgumentNullException("helper");
            _control = helper.TabControl;
            _defaultImage = ImageUtils.SmallImageIndex("html");
            // Tag points back at this task so a tab page can be mapped to its task.
            _page = new XtraTabPage { Tag = this, ImageIndex = _defaultImage };
            _browser = new ExtendedWebBrowser();
            _page.Text = "Loading...";
            _page.Controls.Add(_browser);
            _external = new WebExternal(launcher, this);

            _browser.SelfClose += OnSelfClose;
            _browser.BeforeNavigate2 += OnBeforeNavigate2;
            _browser.NavigateError += OnNavigateError;
            _browser.ProgressChanged += OnProgressChanged;
            _browser.DocumentCompleted += OnDocumentCompleted;
            _browser.DocumentTitleChanged += OnDocumentTitleChanged;
            _browser.DownloadComplete += OnDownloadComplete;
            _browser.DownloadBegin += OnDownloadBegin;
            _browser.NavigateComplete2 += OnNavigateComplete2;
            _browser.NewWindow3 += OnNewWindow3;
            // Exposes the WebExternal bridge to page script through window.external.
            _browser.ObjectForScripting = _external;
            _browser.Dock = DockStyle.Fill;
            _browser.ScrollBarsEnabled = true;
            _browser.Location = new Point(0, 0);
            _browser.MinimumSize = new Size(20, 20);
            // Suppresses script error dialogs so broken pages do not interrupt the user.
            _browser.ScriptErrorsSuppressed = true;
            _browser.CanGoBackChanged += OnCanGoBackChanged;
            _browser.CanGoForwardChanged += OnCanGoForwardChanged;
            // The page joins the tab control last, once the browser and every handler are in
            // place.
            _control.TabPages.Add(_page);
        }

        ~WebTaskIE()
        {
            // Dispose(false) returns at once, so finalization releases nothing; teardown happens
            // only through Dispose().
            Dispose(false);
        }
        #endregion
        #region IWebTask Members

        public Task WaitForReady()
        {
            return Task.CompletedTask;
        }
        /// <summary>
        /// Moves through the browser history. Failures are logged, not thrown, and focus goes back
        /// to the browser either way.
        /// </summary>
        public void Navigate(bool forward)
        {
            try
            {
                if (forward)
                {
                    _browser.GoForward();
                }
                else
                {
                    _browser.GoBack();
                }
            }
            catch (Exception x)
            {
                _manager.Launcher.Logger.Error(x.Message);
            }
            finally
            {
                _browser.Focus();
            }
        }

        public void Navigate(string address, string postData = null)
        {
            if (String.IsNullOrEmpty(address)) throw new ArgumentNullException("address");
            // _merchantPage marks only the pending merchant load and is cleared after the token is
            // sent. _isMerchantPage stays set once any navigation reaches the merchant URL.
            string url = _manager.Launcher.WebConfig.IntergationUrl("SpsMerchant");
            _merchantPage = String.Equals(address, url, StringComparison.OrdinalIgnoreCase);
            if (_merchantPage) _isMerchantPage = true;

            if (String.IsNullOrEmpty(postData))
                _browser.Navigate(address);
            else
            {
                // Post data is ASCII-encoded and sent as a form body with a form-urlencoded
                // content type header.
                var bytes = System.Text.Encoding.ASCII.GetBytes(postData);
                _browser.Navigate(address, null, bytes, "Content-Type: application/x-www-form-urlencoded");
            }
        }

        public void SetFocus()
        {
            _browser.Focus();
        }

        public void Dispose()
        {
            // The wait cursor stays up until the pool thread below finishes trimming memory.
            WaitCursor.Show();
            try
            {
                Dispose(true);
                GC.SuppressFinalize(this);
            }
            finally
            {
                // Trims the physical (aka, private, real) memory requirements
                ThreadPool.QueueUserWorkItem(
                    state => {
                        // Adding -1 to zero gives the all-ones size. Passing it as both limits
                        // asks Windows to trim the process working set as far as it can.
                        nuint size = UIntPtr.Add(new UIntPtr((uint)0), -1);
                        NativeMethods.SetProcessWorkingSetSize(NativeMethods.GetCurrentProcess(), size, size);
                        (state as Dispatcher)?.BeginInvoke(new Action(WaitCursor.Hide));
                    },
                    Dispatcher.CurrentDispatcher);
            }
        }

        public void ReleaseAll()
        {
            _external.ReleaseAll();
        }
        #endregion
        #endregion
        #region Private Methods

        /// <summary>
        /// Event handlers are removed first so no browser event reaches a half-torn-down task. The
        /// page leaves the tab control before it and the browser are disposed, and the COM objects
        /// given to page script are released last.
        /// </summary>
        private void Dispose(bool disposing)
        {
// ReSharper disable once RedundantNameQualifier
            if (_disposed || !disposing) return;
            try
            {
                // Remove all event handlers
                _browser.DownloadBegin -= OnDownloadBegin;
                _browser.DownloadComplete -= OnDownloadComplete;
                _browser.BeforeNavigate2 -= OnBeforeNavigate2;
                _browser.NavigateError -= OnNavigateError;
                _browser.ProgressChanged -= OnProgressChanged;
                _browser.DocumentCompleted -= OnDocumentCompleted;
                _browser.NavigateComplete2 -= OnNavigateComplete2;
                _browser.DocumentTitleChanged -= OnDocumentTitleChanged;
                _browser.CanGoBackChanged -= OnCanGoBackChanged;
                _browser.CanGoForwardChanged -= OnCanGoForwardChanged;
                _browser.NewWindow3 -= OnNewWindow3;
                _browser.SelfClose -= OnSelfClose;
                // Remove controls from the UI visual tree.
                _control.TabPages.Remove(_page);
                _page.Controls.Remove(_browser);
                // Release own resources
                // - C# objects
                _browser.Dispose();
                _page.Dispose();
                // - COM objects exposed to the browser instance
                _external.ReleaseAll();
                // Copmletely remove any potential references
                _page = null;
                _browser = null;
            }
            finally
            {
                    // Set in finally, so a teardown that throws is never run again by a later
                    // Dispose call.
                    _disposed = true;
            }
        }
        #endregion
        #region Private Members

        private readonly DevExpress.XtraTab.XtraTabControl _control;
        private readonly IWebTaskManager _manager;
        private readonly IWebExternal _external;
        private ExtendedWebBrowser _browser;
        private XtraTabPage _page;
        private bool _merchantPage;
        private bool _isMerchantPage;
        private bool _disposed;
        private bool _noCache;
        private int _defaultImage;
        private int _lastCode;
        private int _downloadCount;
        private int _focusIndex = -1;
        #endregion
        #region Properties
        public bool CanGoBack
        {
            get { return _browser.CanGoBack; }
        }

        public bool CanGoForward
        {
            get { return _browser.CanGoForward; }
        }

        public bool NoCache
        {
            get { return _noCache; }
            set { _noCache = value; }
        }

        public string Address
        {
            get
            {
                // Returns the URL-decoded absolute URI, so "a%20b" reads as "a b". It is null when
                // the browser has no URL yet.
                return System.Net.WebUtility.UrlDecode(_browser.Url?.AbsoluteUri);
            }
        }

        public XtraTabPage Page
        {
            get { return _page; }
        }

        public int FocusIndex
        {
            get { return _focusIndex; }
            set { _focusIndex = value; }
        }

        public int DefaultImage
        {
            get { return _defaultImage; }
            set { _defaultImage = value; }
        }

        public IWebTaskManager Manager
        {
            get { return _manager; }
        }

        /// <summary>
        /// Returns true for IE tasks
        /// </summary>
        public bool IsLegacy
        {
            get { return true; }
        }

        /// <summary>
        /// For WEb Merchant and other scripting compatibility
        /// </summary>
        public bool IsDisposed
        {
            get { return _disposed; }
        }

        /// <summary>
        /// True if page has ever navigated to WEb Merchant
        /// </summary>
        public bool IsMerchantPage
        {
            get { return _isMerchantPage; }
            set { _isMerchantPage = value; }
        }

        /// <summary>
        /// True while at least one DownloadBegin has no matching DownloadComplete yet.
        /// </summary>
        public bool IsDownloading
        {
            get { return _downloadCount > 0; }
        }
        #endregion
    }
}

/*
 * Hosts one browser tab: each instance builds a DevExpress tab page holding a WebView2 control,
 * adds it to the manager's tab control, and drives the page through WebView2 events. Setup runs in
 * two stages: adding the control to the page starts OnPageControlAdded, which creates the
 * process-wide environment once and ensures the core, while the initialization-completed handler
 * applies settings and attaches every event handler. An address requested before setup finishes is
 * parked in _navigation and replayed afterward. Navigation events feed the tab title, the progress
 * indicator, back/forward state and an API token sent to the launcher for the merchant page. A
 * POST body given to Navigate waits in _content and _headers until the next document request
 * consumes it. If the browser process exits the control is rebuilt, and disposal navigates to
 * about:blank before tearing the tab down.
 */
using Microsoft.Web.WebView2.Core;
using Microsoft.Web.WebView2.WinForms;
using Newtonsoft.Json;
using System;
using System.Collections.Concurrent;
using System.Drawing;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Reflection;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Threading.Tasks;
using System.Web;
using System.Windows.Forms;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraTab;
using log4net;
using Sage.Erp100.Common;
using Sage.Erp100.Common.Interfaces;
using Sage.Erp100.Launcher.CoreWebView;
using Uri = System.Uri;

namespace Sage.Erp100.Launcher
{
    public sealed class WebTaskEdge : IWebTask, IDisposable
    {
        /// <summary>
        /// Keyed by NavigationId: NavigationStarting adds the start arguments and
        /// NavigationCompleted removes them, so a failed navigation can still report its URI,
        /// IsUserInitiated and IsRedirected.
        /// </summary>
        private readonly ConcurrentDictionary<ulong, CoreWebView2NavigationStartingEventArgs> _requests = new ConcurrentDictionary<ulong, CoreWebView2NavigationStartingEventArgs>();

        private readonly XtraTabControl _control;
        private readonly IWebTaskManager _manager;
        private readonly IWebExternal _external;
        private readonly ILog _logger;

        /// <summary>
        /// Static, so every tab in the process shares it: the first OnPageControlAdded creates it
        /// and later tabs reuse it with the same user data folder.
        /// </summary>
        private static volatile CoreWebView2Environment _environment;

        /// <summary>
        /// Exists only while OnShutdown is waiting; the shutdown completion handler sets it, and
        /// null means nothing is waiting.
        /// </summary>
        private EventWaitHandle _waiter;
        private volatile int _defaultImage;
        /// <summary>
        /// Once true, RecoverPage tears the control down without building a new one.
        /// </summary>
        private volatile bool _recoveryFailed;
        /// <summary>
        /// Set when a WebView2 process fails; while true, Dispose skips the about:blank shutdown
        /// navigation.
        /// </summary>
        private volatile bool _processFailed;
        /// <summary>
        /// True from the first NavigationStarting until the end of the matching
        /// NavigationCompleted, so StartProgress and StopProgress are called in pairs.
        /// </summary>
        private volatile bool _downloading;
        /// <summary>
        /// False until OnPageControlAdded finishes; until then Navigate parks addresses in
        /// _navigation instead of calling the core.
        /// </summary>
        private volatile bool _initialized;
        private volatile bool _disposed;
        /// <summary>
        /// Address parked before initialization; OnPageControlAdded replays and clears it, and
        /// Address falls back to it while the control has no Source.
        /// </summary>
        private string _navigation;
        /// <summary>
        /// Pending POST body, with _headers below; set by Navigate, used once by PreparePostRequest
        /// and cleared there or when any navigation completes.
        /// </summary>
        private string _content;
        private string _headers;
        /// <summary>
        /// Public flag: once Navigate sets it, it stays true and is passed to tabs opened from this
        /// one.
        /// </summary>
        private bool _isMerchantPage;
        /// <summary>
        /// Per navigation: set by Navigate, then consumed by NavigationCompleted to decide whether
        /// an API token is sent.
        /// </summary>
        private bool _merchantPage;
        private WebView2 _browser;
        private XtraTabPage _page;
        /// <summary>
        /// Set last in the initialization-completed handler, after all event handlers are attached;
        /// WaitForReady polls it.
        /// </summary>
        private volatile bool _ready;

        /// <summary>
        /// Starts at -1 until the manager sets it through FocusIndex.
        /// </summary>
        int _focusIndex = -1;

        /// <summary>
        /// Builds the tab page and browser control synchronously, with no WebView2 work here.
        /// Throws ArgumentNullException for a null launcher or manager. Layout of the tab control
        /// is suspended while the page is attached and resumed even if attaching throws.
        /// </summary>
        public WebTaskEdge(ILauncher launcher, IWebTaskManager helper)
        {
            if (launcher == null)
            {
                throw new ArgumentNullException("launcher");
            }
            _manager = helper ?? throw new ArgumentNullException("helper");
            _control = helper.TabControl;
            _defaultImage = ImageUtils.SmallImageIndex("html");
            _logger = _manager.Launcher.Logger;

            _page = new XtraTabPage()
            {
                Tag = this,
                Text = "Loading...",
                BorderStyle = BorderStyle.FixedSingle,
                ImageIndex = _defaultImage
            };

            // Subscribed before the browser is added, so the Controls.Add below triggers core
            // initialization. The handler unsubscribes itself on its first call.
            _page.ControlAdded += OnPageControlAdded;

            _control.SuspendLayout();
            try
            {
                _browser = new WebView2();
                _browser.TabStop = false;
                _browser.KeyDown += OnBrowserKeyDown;
                // Settings and core event subscriptions must wait for this event, because
                // CoreWebView2 is null until initialization completes.
                _browser.CoreWebView2InitializationCompleted += OnCoreWebView2InitializationCompleted;

                // The initialization handler exposes this object to page script under the name
                // "external".
                _external = new WebExternal(launcher, this);

                _page.Controls.Add(_browser);
                _browser.Dock = DockStyle.Fill;

                _control.TabPages.Add(_page);
            }
            finally
            {
                _control.ResumeLayout();
            }
        }
        /// <summary>
        /// Dispose(false) returns at once, so all cleanup runs through the public Dispose.
        /// </summary>
        ~WebTaskEdge()
        {
            Dispose(false);
        }

        /// <summary>
        /// Returns the text of an embedded script found by name under the launcher's Scripts
        /// resource namespace with a .js suffix; for "domLoaded" the resource name ends in
        /// Scripts.domLoaded.js.
        /// </summary>
        private static string GetResourceStream(string resourceName)
        {
            var assembly = Assembly.GetExecutingAssembly();
            var stream = assembly.GetManifestResourceStream($"Sage.Erp100.Launcher.Scripts.{resourceName}.js");
            using (var reader = new StreamReader(stream))
            {
                return reader.ReadToEnd();
            }
        }

        /// <summary>
        /// Turns a JSON string result from ExecuteScriptAsync or WebMessageAsJson into plain text
        /// by trimming quote characters at both ends and resolving backslash escapes. For example,
        /// "x.ico" in quotes becomes x.ico. A JSON null arrives as the unquoted text null and is
        /// returned as null text. Null or whitespace input is returned unchanged, and a string
        /// Regex.Unescape rejects is returned as given.
        /// </summary>
        private static string Unescape(string value)
        {
            try
            {
                return string.IsNullOrWhiteSpace(value) ? value : Regex.Unescape(value.Trim('"'));
            }
            catch
            {
                return value;
            }
        }

        /// <summary>
        /// Rebuilds the browser after its process exited. Disposes the old control and clears the
        /// page; if an earlier attempt failed it stops there. Otherwise it creates a new control,
        /// parks the old address through Navigate, and calls OnPageControlAdded directly, because
        /// that handler has already unsubscribed from ControlAdded. Any exception sets both failure
        /// flags and closes the tab through the manager.
        /// </summary>
        private void RecoverPage()
        {
            try
            {
                // Read before the control is disposed, while Source still holds the current page.
                var address = Address;
                // Cleared first so that Navigate below parks the address instead of calling a core
                // that no longer exists.
                _initialized = false;
                _downloading = false;
                // Each teardown step has its own try because the control may already be unusable
                // after the process exit, and a failure here must not stop the rebuild.
                try
                {
                    _browser.Visible = false;
                }
                catch { }
                try
                {
                    _browser.Dispose();
                }
                catch { }
                _page.Controls.Clear();
                if (_recoveryFailed)
                {
                    return;
                }

                _logger.Info($"Attempting to recover the web page '{address}'");

                _processFailed = false;
                _browser = new WebView2();
                _browser.CoreWebView2InitializationCompleted += OnCoreWebView2InitializationCompleted;
                _page.Controls.Add(_browser);
                _browser.Dock = DockStyle.Fill;
                Navigate(address);

                OnPageControlAdded(this, new ControlEventArgs(_browser));
            }
            catch
            {
                _processFailed = true;
                _recoveryFailed = true;
                _manager.Close(this);
            }
        }

        private void ClearPostContent()
        {
            _content = null;
            _headers = null;
        }

        /// <summary>
        /// Turns the current document request into a POST carrying _content as UTF-8 and applies
        /// _headers as CRLF-separated "Name: value" lines. A line is applied only when splitting on
        /// ':' gives exactly two non-empty parts. For example, "Content-Type:
        /// application/x-www-form-urlencoded" gives two parts, but a value holding another colon
        /// gives three and is skipped. Pending content is cleared in every case, so later requests
        /// go out unchanged.
        /// </summary>
        private void PreparePostRequest(CoreWebView2WebResourceRequest request)
        {
            if (request == null)
            {
                return;
            }
            try
            {
                var body = new MemoryStream(Encoding.UTF8.GetBytes(_content));
                // Rewinds to the start so WebView2 reads the whole body.
                body.Seek(0, SeekOrigin.Begin);
                request.Method = HttpMethod.Post.Method;
                request.Content = body;
                if (!string.IsNullOrWhiteSpace(_headers))
                {
                    foreach (var line in _headers.Split(new[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries))
                    {
                        var parts = line.Split(new[] { ':' }, StringSplitOptions.RemoveEmptyEntries);
                        if (parts.Length == 2)
                        {
                            request.Headers.SetHeader(parts[0].Trim(), parts[1].Trim());
                        }
                    }
                }
            }
            finally
            {
                ClearPostContent();
            }
        }

        /// <summary>
        /// Runs on a pool thread during Dispose. It marshals an about:blank navigation onto the
        /// browser's thread and blocks for up to 2000 ms for the completion signal, so an
        /// unresponsive page holds up disposal no longer than that. The wait handle is created
        /// before navigating so the completion handler always has one to set.
        /// </summary>
        void OnShutdown()
        {
            _waiter = new EventWaitHandle(false, EventResetMode.ManualReset);
            try
            {
                CoreWebViewControls.SafeInvoke(_browser, () =>
                {
                    _browser.CoreWebView2.NavigationCompleted += OnShutdownNavigationComplete;
                    _browser.CoreWebView2.Navigate("about:blank");
                });
                _waiter.WaitOne(2000);
            }
            finally
            {
                _waiter.Dispose();
                _waiter = null;
            }
        }

        /// <summary>
        /// Detaches itself so it fires once, and signals in finally so OnShutdown is released even
        /// if detaching throws. The null check covers a completion that arrives after OnShutdown
        /// has disposed and cleared the handle.
        /// </summary>
        void OnShutdownNavigationComplete(object sender, CoreWebView2NavigationCompletedEventArgs e)
        {
            try
            {
                _browser.CoreWebView2.NavigationCompleted -= OnShutdownNavigationComplete;
            }
            finally
            {
                _waiter?.Set();
            }
        }

        /// <summary>
        /// Runs once, and only for explicit disposal. It stops loading and detaches the control
        /// events, and detaches core events only if initialization finished. Unless a process
        /// failed, it runs the about:blank shutdown on a worker, then removes and disposes the page
        /// and browser and releases the external object. Errors are logged, and finally marks the
        /// instance disposed so any later call returns at once.
        /// </summary>
        private void Dispose(bool disposing)
        {
            if (_disposed || !disposing)
            {
                return;
            }
            try
            {
                if (_browser != null)
                {
                    _browser.Stop();
                    _browser.CoreWebView2InitializationCompleted -= OnCoreWebView2InitializationCompleted;
                    _browser.KeyDown -= OnBrowserKeyDown;
                    if (_initialized && _browser.CoreWebView2 != null)
                    {
                        _browser.CoreWebView2.DOMContentLoaded -= OnDOMContentLoaded;
                        _browser.CoreWebView2.ProcessFailed -= OnCoreWebView2ProcessFailed;
                        _browser.CoreWebView2.PermissionRequested -= OnCoreWebView2PermissionRequested;
                        _browser.CoreWebView2.WebMessageReceived -= OnCoreWebView2WebMessageReceived;
                        _browser.CoreWebView2.WebResourceRequested -= OnCoreWebView2WebResourceRequested;
                        _browser.CoreWebView2.NewWindowRequested -= OnCoreWebView2NewWindowRequested;
                        _browser.CoreWebView2.NavigationStarting -= OnCoreWebView2NavigationStarting;
                        _browser.CoreWebView2.ContentLoading -= OnCoreWebView2ContentLoading;
                        _browser.CoreWebView2.DocumentTitleChanged -= OnCoreWebView2DocumentTitleChanged;
                        _browser.CoreWebView2.HistoryChanged -= OnCoreWebView2HistoryChanged;
                        _browser.CoreWebView2.WindowCloseRequested -= OnCoreWebView2WindowCloseRequested;
                        _browser.CoreWebView2.NavigationCompleted -= OnCoreWebView2NavigationCompleted;
                        if (!_processFailed)
                        {
                            // OnShutdown runs on a pool thread and marshals its navigation back to
                            // the browser's thread through SafeInvoke.
                            CoreWebViewTasks.WaitWithPumping(Task.Run(OnShutdown));
                            if (_browser != null && _browser.CoreWebView2 != null)
                            {
                                //Cannot do this in OnShutdown since it may cause the thread to hang if there is pending script dialog request
                                _browser.CoreWebView2.ScriptDialogOpening -= OnCoreWebView2ScriptDialogOpening;
                            }
                        }
                    }
                    if (_browser != null)
                    {
                        _browser.Visible = false;
                    }
                }
                _control.TabPages.Remove(Page);
                _page.Controls.Clear();
                _page.Dispose();
                _browser?.Dispose();
                _external.ReleaseAll();
            }
            catch (Exception x)
            {
                _logger.Error("Error during the dispose of WebTask", x);
            }
            finally
            {
                _page = null;
                _browser = null;
                _initialized = false;
                _disposed = true;
            }
        }

        #region IDisposable

        /// <summary>
        /// Shows the wait cursor because disposal can block for up to the two-second shutdown wait;
        /// the cursor is hidden again even if disposal throws.
        /// </summary>
        public void Dispose()
        {
            WaitCursor.Show();
            try
            {
                Dispose(true);
                GC.SuppressFinalize(this);
            }
            finally
            {
                WaitCursor.Hide();
            }
        }

        #endregion

        #region IWebTask

        /// <summary>
        /// Polls _ready every 100 ms on a pool thread. There is no timeout, so it finishes only
        /// once the initialization handler sets the flag. New-window handling uses it to wait for
        /// the new tab's core.
        /// </summary>
        public async Task WaitForReady()
        {
            await Task.Run(async () =>
            {
                while (!_ready)	// concurrent variable
                {
                    await Task.Delay(100);
                }
            });
        }

        /// <summary>
        /// Moves through history; errors are logged, and focus returns to the page content either
        /// way.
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
                _logger.Error($"Error during Navigate({(forward ? "forward" : "back")})", x);
            }
            finally
            {
                CoreWebViewControls.InnerFocus(_browser);
            }
        }

        /// <summary>
        /// Second stage of setup, run once per instance. Creates the shared environment in a
        /// WebView2 folder under the user's local application data if none exists, ensures the
        /// core, and focuses it when this tab is selected. Injects the domLoaded script into every
        /// document, adding the contextMenu script when built-in context menus are off, since
        /// "contextmenu" web messages then show the launcher's own menu. Then it replays any parked
        /// address. _initialized is set only at the end, so a Navigate call made during these
        /// awaits is parked and still replayed. On an exception the error is logged and
        /// _initialized stays false.
        /// </summary>
        async void OnPageControlAdded(object sender, ControlEventArgs e)
        {
            _page.ControlAdded -= OnPageControlAdded;
            try
            {
                var folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), @"Sage 100\WebView2");
                if (_environment == null)
                {
                    _environment = await CoreWebView2Environment.CreateAsync(null, folder);
                }
                await _browser.EnsureCoreWebView2Async(_environment);
                var core = _browser.CoreWebView2;
                if (_page.Equals(_control.SelectedTabPage))
                {
                    CoreWebViewControls.InnerFocus(_browser);
                }
                var sb = new StringBuilder(GetResourceStream("domLoaded"));
                if (!core.Settings.AreDefaultContextMenusEnabled)
                {
                    sb.Append(GetResourceStream("contextMenu"));
                }
                await core.AddScriptToExecuteOnDocumentCreatedAsync(sb.ToString());
                try
                {
                    if (!string.IsNullOrWhiteSpace(_navigation))
                    {
                        core.Navigate(_navigation);
                    }
                }
                finally
                {
                    // Cleared even if Navigate throws, so a bad parked address is not replayed
                    // again.
                    _navigation = null;
                }
                _initialized = true;
                _logger.Debug("WebView2 initialization has completed.");
            }
            catch (Exception x)
            {
                _logger.Error("Error during WebView2 initialization", x);
            }
        }

        /// <summary>
        /// Configures the new core. Browser accelerator keys are on and the status bar is off.
        /// Default script dialogs are off, so ScriptDialogOpening shows them instead. Context menus
        /// follow the launcher state. Every request of Document context is filtered, so
        /// WebResourceRequested sees top-level navigations for POST injection. If the core is
        /// missing, the exception is logged and _ready stays false.
        /// </summary>
        void OnCoreWebView2InitializationCompleted(object sender, CoreWebView2InitializationCompletedEventArgs e)
        {
            try
            {
                var core = _browser.CoreWebView2;
                core.Settings.AreBrowserAcceleratorKeysEnabled = true;
                core.Settings.IsStatusBarEnabled = false;
                core.Settings.AreDefaultScriptDialogsEnabled = false;
                core.Settings.AreDefaultContextMenusEnabled = _manager.Launcher.State.EdgeDefaultContextMenus;
                core.AddHostObjectToScript("external", _external);
                core.AddWebResourceRequestedFilter("*", CoreWebView2WebResourceContext.Document);
                core.PermissionRequested += OnCoreWebView2PermissionRequested;
                core.ProcessFailed += OnCoreWebView2ProcessFailed;
                core.DOMContentLoaded += OnDOMContentLoaded;
                core.WebMessageReceived += OnCoreWebView2WebMessageReceived;
                core.WebResourceRequested += OnCoreWebView2WebResourceRequested;
                core.NewWindowRequested += OnCoreWebView2NewWindowRequested;
                core.NavigationStarting += OnCoreWebView2NavigationStarting;
                core.ContentLoading += OnCoreWebView2ContentLoading;
                core.DocumentTitleChanged += OnCoreWebView2DocumentTitleChanged;
                core.HistoryChanged += OnCoreWebView2HistoryChanged;
                core.NavigationCompleted += OnCoreWebView2NavigationCompleted;
                core.WindowCloseRequested += OnCoreWebView2WindowCloseRequested;
                core.ScriptDialogOpening += OnCoreWebView2ScriptDialogOpening;
                _ready = true;
                _logger.Info($"OnCoreWebView2Ready has completed, the browser process id is {core.BrowserProcessId}.");
            }
            catch (Exception x)
            {
                _logger.Error("Error during OnCoreWebView2Ready", x);
            }
        }

        /// <summary>
        /// Swallows the Alt key (Keys.Menu) and shows the key tips of the ribbon on the open form
        /// named MainForm instead. The work is queued to a pool thread and posted back with
        /// BeginInvoke, so it runs after this key event returns. Nothing happens if that form is
        /// not a RibbonForm, and errors inside are ignored.
        /// </summary>
        void OnBrowserKeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Menu)
            {
                e.Handled = true;
                var mainForm = Application.OpenForms["MainForm"];
                var form = mainForm as RibbonForm;
                if (form != null)
                {
                    Task.Run(() =>
                    {
                        form.BeginInvoke(new MethodInvoker(() =>
                        {
                            Application.DoEvents();
                            try
                            {
                                form.Focus();
                                form.Capture = true;
                                form.Ribbon.KeyTipManager.ShowKeyTips();
                            }
                            catch { }
                        }));
                    });
                }
            }
        }

        void OnCoreWebView2PermissionRequested(object sender, CoreWebView2PermissionRequestedEventArgs e)
        {
            // Every permission request is given the Default state, leaving the choice to
            // WebView2's own handling.
            e.State = CoreWebView2PermissionState.Default;
        }

        /// <summary>
        /// Waits one second after DOMContentLoaded, then asks the page for its shortcut icon
        /// through getShortcutIcon(). An empty result or the text null leaves the icon as it is.
        /// </summary>
        async void OnDOMContentLoaded(object sender, CoreWebView2DOMContentLoadedEventArgs e)
        {
            await Task.Delay(1000);
            if (_browser != null)
            {
                var href = Unescape(await _browser.CoreWebView2.ExecuteScriptAsync("getShortcutIcon()"));
                if (!string.IsNullOrEmpty(href) && !string.Equals(href, "null", StringComparison.OrdinalIgnoreCase))
                {
                    WebTask.SetFavoriteIcon(this, href);
                }
            }
        }

        void OnCoreWebView2ProcessFailed(object sender, CoreWebView2ProcessFailedEventArgs e)
        {
            _logger.Error($"OnCoreWebView2ProcessFailed({e.ProcessFailedKind}) on page '{Address}'.");
            // Every failure kind sets the flag, so Dispose skips the shutdown navigation; only an
            // exited browser process triggers recovery.
            _processFailed = true;
            if (e.ProcessFailedKind == CoreWebView2ProcessFailedKind.BrowserProcessExited)
            {
                //Shut down and relaunch only the WebView2 Runtime process
                //https://learn.microsoft.com/en-us/microsoft-edge/webview2/concepts/process-model?tabs=csharp
                RecoverPage();
            }
        }

        /// <summary>
        /// Stands in for the built-in dialogs turned off at initialization. The deferral keeps the
        /// page waiting for the user's answer and is completed on every path. Alert and Confirm are
        /// accepted only on OK, and Prompt returns the edited text on OK. Beforeunload is always
        /// accepted, so leaving a page never asks. Cancel and unlisted kinds leave the dialog
        /// unaccepted.
        /// </summary>
        void OnCoreWebView2ScriptDialogOpening(object sender, CoreWebView2ScriptDialogOpeningEventArgs e)
        {
            var defer = e.GetDeferral();
            try
            {
                switch (e.Kind)
                {
                    default:
                        break;
                    case CoreWebView2ScriptDialogKind.Alert:
                        if (XtraMessageBox.Show(e.Message, "This page says") == DialogResult.OK)
                        {
                            e.Accept();
                            return;
                        }
                        break;
                    case CoreWebView2ScriptDialogKind.Confirm:
                        if (XtraMessageBox.Show(e.Message, "This page says", MessageBoxButtons.OKCancel) == DialogResult.OK)
                        {
                            e.Accept();
                            return;
                        }
                        break;
                    case CoreWebView2ScriptDialogKind.Prompt:
                        var text = e.DefaultText;
                        if (CoreWebViewPrompt.Show("This page says", e.Message, ref text) == DialogResult.OK)
                        {
                            e.ResultText = text;
                            e.Accept();
                            return;
                        }
                        break;
                    case CoreWebView2ScriptDialogKind.Beforeunload:
                        e.Accept();
                        break;
                }
            }
            finally
            {
                defer.Complete();
            }
        }

        void OnCoreWebView2WindowCloseRequested(object sender, object e)
        {
            _logger.Info($"OnCoreWebView2WindowCloseRequested invoked by page '{Address}'.");
            // The close is queued to a pool thread rather than run inside the WebView2 event
            // handler.
            ThreadPool.QueueUserWorkItem(state => _manager.Close(state as IWebTask), this);
        }

        /// <summary>
        /// Finishes a navigation. It removes the recorded start arguments and drops any pending
        /// POST body. A failure is logged, or, for a URI that PathingUtils.IsRooted accepts, the
        /// title is set from the last path segment; a failed merchant navigation sends an empty
        /// token. On success the title comes from the document or the address, and for the merchant
        /// page the token is read from the body. If progress is running, it stops one second later.
        /// </summary>
        async void OnCoreWebView2NavigationCompleted(object sender, CoreWebView2NavigationCompletedEventArgs e)
        {
            _logger.Debug($"{e.NavigationId} OnCoreWebView2NavigationCompleted");
            if (!_requests.TryRemove(e.NavigationId, out var args))
            {
                args = null;
            }
            try
            {
                ClearPostContent();
                if (!e.IsSuccess)
                {
                    if (args == null)
                    {
                        _logger.Error($"OnCoreWebView2NavigationCompleted({e.WebErrorStatus}) error.");
                    }
                    else
                    {
                        if (!PathingUtils.IsRooted(args.Uri))
                        {
                            _logger.Error($"OnCoreWebView2NavigationCompleted({e.WebErrorStatus}) error.\r\nAddress = {args.Uri}, IsUserInitiated = {args.IsUserInitiated}, IsRedirected = {args.IsRedirected}");
                        }
                        else
                        {
                            try
                            {
                                var uri = new Uri(args.Uri);
                                var last = uri.Segments.Length > 1 ? uri.Segments[uri.Segments.Length-1] : string.Empty;
                                WebTask.SetTitle(this, System.Web.HttpUtility.UrlDecode(string.IsNullOrEmpty(last) ? Address : last));
                            }
                            catch
                            {
                            }
                        }
                    }
                    if (_merchantPage)
                    {
                        _merchantPage = false;
                        _manager.Launcher.SendApiToken(string.Empty);
                    }
                }
                else
                {
                    var title = _browser.CoreWebView2.DocumentTitle;
                    // An untitled about:blank page, as used for shutdown and new windows, only
                    // sets NoCache and keeps the current title.
                    if (string.IsNullOrEmpty(title) && Address.Equals("about:blank", StringComparison.OrdinalIgnoreCase))
                    {
                        NoCache = true;
                    }
                    else
                    {
                        WebTask.SetTitle(this, string.IsNullOrEmpty(title) ? Address : title);

                        if (_merchantPage)
                        {
                            var token = string.Empty;
                            try
                            {
                                _merchantPage = false;
                                var outerHTML = Unescape(await _browser.CoreWebView2.ExecuteScriptAsync("document.body.outerHTML"));
                                // Finds an HTML comment such as <!-- ApiToken:abc123 --> and takes
                                // abc123. The token runs up to the first whitespace, and exactly
                                // one whitespace character must precede -->.
                                var reg = new Regex("<!--\\s*ApiToken:([^\\s]*)\\s-->", RegexOptions.IgnoreCase);
                                var result = reg.Match(outerHTML);
                                token = result.Success ? result.Groups[1].Value : string.Empty;
                            }
                            finally
                            {
                                // Sent in finally, so the launcher always gets a reply for a
                                // merchant page: an empty string if the script or match fails.
                                _manager.Launcher.SendApiToken(token);
                            }
                        }
                    }
                }
            }
            catch (Exception x)
            {
                _logger.Error("Error during OnCoreWebView2NavigationCompleted.", x);
                WebTask.SetTitle(this, string.Empty);
            }
            finally
            {
                // The flag is cleared only here, one second after completion. A NavigationStarting
                // within that second sees it still true and does not start progress again.
                if (_downloading)
                {
                    await Task.Delay(1000);
                    _downloading = false;
                    WebTask.StopProgress(this);
                }
            }
        }

        void OnCoreWebView2HistoryChanged(object sender, object e)
        {
            // Back and forward state is pushed to the manager only for the selected tab.
            if (_control.SelectedTabPage.Equals(_page))
            {
                _manager.SetControlState(CanGoBack, CanGoForward);
            }
        }

        void OnCoreWebView2DocumentTitleChanged(object sender, object e)
        {
            // Title changes are ignored on about:blank. Otherwise the title falls back to the
            // address, and then to an empty string.
            if (!string.IsNullOrEmpty(Address) && Address.Equals("about:blank", StringComparison.OrdinalIgnoreCase))
            {
                return;
            }
            var title = _browser.CoreWebView2.DocumentTitle;
            _logger.Debug("OnCoreWebView2DocumentTitleChanged");
            WebTask.SetTitle(this, !string.IsNullOrWhiteSpace(title) ? title : Address ?? string.Empty);
        }

        void OnCoreWebView2ContentLoading(object sender, CoreWebView2ContentLoadingEventArgs e)
        {
            _logger.Debug($"{e.NavigationId} OnCoreWebView2ContentLoading");
        }

        void OnCoreWebView2NavigationStarting(object sender, CoreWebView2NavigationStartingEventArgs e)
        {
            _logger.Debug($"{e.NavigationId} OnCoreWebView2NavigationStarting");
            // Recorded so NavigationCompleted can report the URI and flags of a failed navigation.
            _requests.TryAdd(e.NavigationId, e);

            if (!_downloading)
            {
                _downloading = true;
                WebTask.StartProgress(this);
            }
        }

        /// <summary>
        /// Marks the request handled so nothing opens by default, after mapping the URI through the
        /// configured redirects. Blocked popups are dropped, and allowed popups go to
        /// NavigateExternal. Anything else opens a new about:blank tab that inherits the merchant
        /// flag, waits for its core, and reads its private _browser field by reflection. It then
        /// hands that core over as NewWindow with Handled false, so WebView2 loads the request
        /// there. The deferral holds the request across the awaits.
        /// </summary>
        async void OnCoreWebView2NewWindowRequested(object sender, CoreWebView2NewWindowRequestedEventArgs e)
        {
            _logger.Debug($"OnCoreWebView2NewWindowRequested for {e.Uri}");
            var mapped = _manager.Launcher.WebConfig.RemapRedirect(e.Uri);
            e.Handled = true;

            if (_manager.Launcher.WebConfig.BlockPopups(mapped))
            {
                return;
            }
            if (_manager.Launcher.WebConfig.AllowPopups(mapped))
            {
                _manager.NavigateExternal(mapped);
                return;
            }
            var deferral = e.GetDeferral();
            try
            {
                var task = _manager.Navigate("about:blank", null, IsMerchantPage);
                await task.WaitForReady();
                var browser = task.GetType().GetField("_browser", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(task) as WebView2;
                e.Handled = false;
                e.NewWindow = browser.CoreWebView2;
            }
            finally
            {
                deferral.Complete();
            }
        }

        void OnCoreWebView2WebResourceRequested(object sender, CoreWebView2WebResourceRequestedEventArgs e)
        {
            _logger.Debug("OnCoreWebView2WebResourceRequested");
            // Without a pending POST body the request passes through unchanged and no deferral is
            // taken.
            if (_content == null)
            {
                return;
            }
            var defer = e.GetDeferral();
            try
            {
                PreparePostRequest(e.Request);
            }
            finally
            {
                defer.Complete();
            }
        }

        /// <summary>
        /// A string message arrives as quoted JSON, so it is unescaped into the inner JSON before
        /// being deserialized. For "contextmenu" the popup is placed at the page's screen origin
        /// plus the client point: a page at (100, 200) and a click at (10, 20) give (110, 220). A
        /// "scroll" message closes any open ribbon menus.
        /// </summary>
        void OnCoreWebView2WebMessageReceived(object sender, CoreWebView2WebMessageReceivedEventArgs e)
        {
            var json = Unescape(e.WebMessageAsJson);
            var msg = JsonConvert.DeserializeObject<CoreWebViewEvent>(json);
            _logger.Debug($"WebMessage Event: {msg.WebEvent}:{msg.Content}");
            if (msg.WebEvent.Equals("contextmenu"))
            {
                var bounds = _page.RectangleToScreen(_page.ClientRectangle);
                var point = new Point(bounds.X + msg.ClientX, bounds.Y + msg.ClientY);
                CoreWebViewContextMenu.ShowPopup(msg, this, point);
            }
            else if (msg.WebEvent.Equals("scroll"))
            {
                var mainForm = Application.OpenForms["MainForm"];
                if (mainForm is RibbonForm form)
                {
                    form.Ribbon.Manager.CloseMenus();
                }
            }
        }

        #endregion


        #region Properties

        /// <summary>
        /// Uses the control's current Source, or the parked address while there is none,
        /// URL-decoded; it is empty when neither is set.
        /// </summary>
        public string Address => System.Net.WebUtility.UrlDecode(_browser?.Source?.AbsoluteUri ?? _navigation) ?? string.Empty;

        public bool CanGoBack => _browser?.CanGoBack ?? false;

        public bool CanGoForward => _browser?.CanGoForward ?? false;

        public int DefaultImage
        {
            get { return _defaultImage; }
            set { _defaultImage = value; }
        }

        public int FocusIndex
        {
            get { return _focusIndex; }
            set { _focusIndex = value; }
        }

        public IWebTaskManager Manager
        {
            get { return _manager; }
        }

        public bool IsDisposed => _disposed;

        public bool IsDownloading => _downloading;

        public bool IsMerchantPage { get => _isMerchantPage; set => _isMerchantPage = value; }

        public bool IsLegacy => false;

        /// <summary>
        /// Set when a navigation ends on an untitled about:blank page.
        /// </summary>
        public bool NoCache { get; set; }

        public XtraTabPage Page => _page;
        #endregion

        /// <summary>
        /// Throws ArgumentNullException for a null or empty address. The URL-decoded address is
        /// compared case-insensitively with the configured "SpsMerchant" integration URL to set
        /// both merchant flags. Post data is stored with a form-urlencoded Content-Type for the
        /// next document request. The undecoded address is navigated at once if initialized, and
        /// parked otherwise.
        /// </summary>
        public void Navigate(string address, string postData = null)
        {
            if (string.IsNullOrEmpty(address))
            {
                throw new ArgumentNullException(nameof(address));
            }
            var decoded = WebUtility.UrlDecode(address);

            var merchant = _manager.Launcher.WebConfig.IntergationUrl("SpsMerchant");
            _merchantPage = string.Equals(decoded, merchant, StringComparison.OrdinalIgnoreCase);

            if (_merchantPage)
            {
                _isMerchantPage = true;
            }
            if (!string.IsNullOrEmpty(postData))
            {
                _content = postData;
                _headers = "Content-Type: application/x-www-form-urlencoded";
            }

            if (_initialized)
            {
                _browser?.CoreWebView2?.Navigate(address);
            }
            else
            {
                _navigation = address;
            }
        }

        /// <summary>
        /// Does nothing before initialization. The merchant flag is captured now, so the new tab
        /// inherits it. The manager call is queued to a pool thread and then marshaled onto the tab
        /// control's thread.
        /// </summary>
        public void OpenNewTab(string address)
        {
            if (_initialized && _browser.CoreWebView2 != null)
            {
                var merchantPage = IsMerchantPage;
                ThreadPool.QueueUserWorkItem(state =>
                {
                    CoreWebViewControls.SafeInvoke(_control, () =>
                    {
                        _manager.Navigate(state.ToString(), null, merchantPage);
                    });
                }, address);
            }
        }

        public void OpenNewWindow(string address)
        {
            _manager.NavigateExternal(address);
        }

        public void Inspect()
        {
            if (_initialized && _browser.CoreWebView2 != null)
            {
                _browser.CoreWebView2?.OpenDevToolsWindow();
            }
        }

        /// <summary>
        /// Returns the script's result as JSON text, or null before initialization.
        /// </summary>
        public async Task<string> Execute(string script)
        {
            if (_initialized && _browser.CoreWebView2 != null)
            {
                return await _browser.ExecuteScriptAsync(script);
            }
            return null;
        }

        public void Reload()
        {
            if (_initialized && _browser.CoreWebView2 != null)
            {
                _browser.CoreWebView2?.Reload();
            }
        }

        public void SetFocus()
        {
            // A local copy keeps the check and the focus call on the same control even if Dispose
            // clears the field in between.
            var browser = _browser;
            if (browser == null)
            {
                return;
            }
            CoreWebViewControls.InnerFocus(browser);
        }
    }
}

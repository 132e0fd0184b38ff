using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.Web.WebView2.Core;
using Microsoft.Web.WebView2.WinForms;
using Sage.BankingCloud.Common.UI;
using Sage.BankingCloud.Client.Interfaces;

namespace Lorvovia.BankingCloud.Common
{
    /// <summary>
    /// Wraps the WebView2 control
    /// </summary>
    public class WebViewBrowser : IBrowser
    {
        /// <summary>
        /// Manifest resource name, so it must match the assembly's default namespace and folder
        /// path.
        /// </summary>
        private const string ScriptName = "Lorvovia.BankingCloud.Resources.WebViewScript";
        /// <summary>
        /// Script reaches the callback under this name through the WebView2 host object bridge.
        /// </summary>
        private const string ExternalName = "external";

        private readonly ILogger _logger;
        private bool _initialized;
        private bool _allowNavigation = true;
        private WebView2 _webView2;

        public WebViewBrowser(ILogger logger = null)
        {
            _logger = logger;
        }

        /// <summary>
        /// This creates the hidden browser control that the constructor of BrowserForm expects
        /// </summary>
        /// <param name="url"></param>
        public void Initialize(Uri url)
        {
            // The url is ignored here; NavigateTo sets the page later.
            InitializeWebBrowser();
        }

        /// <summary>
        /// Calls the webbrowser control to navigate to the url specified
        /// </summary>
        /// <param name="url"></param>
        public void NavigateTo(Uri url)
        {
            // Valid only after Initialize; before it, _webView2 is null.
            _webView2.Source = url;
        }

        /// <summary>
        /// Add script and net object to the webbrowser. Additional actions can be performed in the
        /// callback object
        /// </summary>
        /// <param name="responseCallback"></param>
        public void SetupJScriptObject(Sage.BankingCloud.Common.UI.BrowserResponseCallback responseCallback)
        {
            var pageCallback = new WebViewBrowserResponseCallback(responseCallback, _logger);
            // Needs CoreWebView2, so this must run after Initialize has finished and the ready
            // handler has fired.
            _webView2.CoreWebView2.AddHostObjectToScript(ExternalName, pageCallback);

            // load script file and add to control document
            using (Stream stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(ScriptName))
            {
                using (StreamReader reader = new StreamReader(stream))
                {
                    // Blocks on the read so the script is registered before any navigation; it
                    // applies to documents created after this call.
                    var script = reader.ReadToEndAsync().Result;
                    _webView2.CoreWebView2.AddScriptToExecuteOnDocumentCreatedAsync(script);
                }
            }
        }

        /// <summary>
        /// Null after the control is disposed.
        /// </summary>
        public Control BrowserControl => _webView2;

        private void OnPreviewKeyDown(object sender, PreviewKeyDownEventArgs e)
        {
            if (e.KeyCode == Keys.Back)
            {
                // Backspace blocks exactly one next navigation, so the page can't be left by
                // browser back.
                _allowNavigation = false;
            }
        }

        private void OnNavigating(object sender, CoreWebView2NavigationStartingEventArgs e)
        {
            if (!_allowNavigation)
            {
                e.Cancel = true;
                // Reset so only the one navigation caused by the key is cancelled.
                _allowNavigation = true;
            }
        }

        private void OnCoreWebView2Ready(object sender, EventArgs e)
        {
            var coreWebView = _webView2.CoreWebView2;

            // Always make sure there is no cookies from other sessions
            coreWebView.CookieManager.DeleteAllCookies();

            // supress random desktop clicks
            coreWebView.Settings.AreDefaultContextMenusEnabled = false;
            coreWebView.Settings.AreBrowserAcceleratorKeysEnabled = false;
            coreWebView.Settings.IsStatusBarEnabled = false;
            coreWebView.Settings.AreDefaultContextMenusEnabled = false;
            // Left enabled so page alert and confirm dialogs still show.
            coreWebView.Settings.AreDefaultScriptDialogsEnabled = true;

            _webView2.PreviewKeyDown += OnPreviewKeyDown;
            _webView2.NavigationStarting += OnNavigating; 
            _webView2.Disposed += OnWebView2Disposed;

            // Marks the handlers as attached so disposal knows to detach them.
            _initialized = true;
        }

        private void InitializeWebBrowser()
        {
            // Guards against building a second control when Initialize is called twice.
            if (_webView2 != null)
            {
                return;
            }

            _webView2 = new WebView2();
            _webView2.CoreWebView2InitializationCompleted += OnCoreWebView2Ready;

            // Build user data folder path and ensure it exists
            string userData = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Ledgerline", "BankingCloud");
            if (!Directory.Exists(userData))
            {
                Directory.CreateDirectory(userData);
            }

            // Create the WebView2 environment with the user data folder
            var env = Microsoft.Web.WebView2.Core.CoreWebView2Environment.CreateAsync(userDataFolder: userData).WaitWithPumpingResult();

            _webView2.EnsureCoreWebView2Async(env).WaitWithPumpingResult();
        }

        private void OnWebView2Disposed(object sender, EventArgs e)
        {
            if (_webView2 == null)
            {
                return;
            }

            // Handlers are only detached if the ready handler attached them.
            if (_initialized)
            {
                _webView2.PreviewKeyDown -= OnPreviewKeyDown;
                _webView2.NavigationStarting -= OnNavigating;
                _webView2.Disposed -= OnWebView2Disposed;
            }

            _webView2 = null;
            _initialized = false;
        }
    }
}

using System;
using System.Windows.Forms;
using System.Threading.Tasks;

namespace PelvaNia.Payroll.SyncClient
{
    public partial class frmUserCredentials : Form
    {
        /// <summary>
        /// The start URL is kept as a string and parsed again wherever it is compared, so the
        /// constructor throws here if the string is not an absolute URI.
        /// </summary>
        private string _StartUrl;
        private Uri _StartUri;
        private string _Token;
        private string _ErrorReason;

        private string _Message;

        private bool _SuccessfulLogin;

        private const string _UriSubstringSuccess = "Success";             // The SUCCESS substring used in the URL now that we're calling portal to retrieve jwt token
        private const string _UriSubstringError = "Error";                 // The Error substring used in the URL now that we're calling portal to error reason

        public frmUserCredentials(string startUri)
        {
            _StartUrl = startUri;
            _StartUri = new Uri(startUri);
            _SuccessfulLogin = false;
            // Starts out as a failure message, so a dialog closed before any result page arrives
            // still reports a failure.
            _Message = Constants.AUTHENTICATION_FAILURE;
            InitializeComponent();
            // The browser stays hidden until a page that is neither a success nor an error page
            // loads, so result pages never flash on screen.
            HideLogon();
        }

        internal bool Success
        {
            get 
            { 
                return _SuccessfulLogin; 
            }
        }

        internal string Token
        {
            get
            {
                return _Token;
            }
        }

        internal string ErrorReason
        {
            get
            {
                return _ErrorReason;
            }
        }

        public string Message => _Message;

        private void HideLogon()
        {
            m_webBrowser.BrowserControl.Visible = false;
        }

        private void ShowLogon()
        {
            m_webBrowser.BrowserControl.Visible = true;
        }

        private void frmUserCredentials_Load(object sender, EventArgs e)
        {
            HideLogon();
            // The form is shrunk to fit the working area of the monitor it opens on, but it is
            // never enlarged.
            var screen = Screen.FromHandle(Handle);
            Size = new System.Drawing.Size
            {
                Height = Math.Min(screen.WorkingArea.Height, Size.Height),
                Width = Math.Min(screen.WorkingArea.Width, Size.Width)
            };
            m_webBrowser.BrowserControl.Size = new System.Drawing.Size(Size.Width, Size.Height);
            StartPosition = FormStartPosition.CenterParent;
            CenterToParent();
            // Navigation has to wait for WebBrowserReady because setting Source before the core
            // view exists would not start the login page.
            m_webBrowser.WebBrowserReady += M_webBrowser_WebBrowserReady;
            m_webBrowser.Initialize(null);
        }

        private void M_webBrowser_WebBrowserReady(object sender, EventArgs e)
        {
            m_webBrowser.NavigateTo(new Uri(_StartUrl));
            // Unsubscribing after the first ready event means later ready events do not restart
            // the login flow.
            m_webBrowser.WebBrowserReady -= M_webBrowser_WebBrowserReady;
        }

        /// <summary>
        /// Routing is decided only by a case-sensitive substring of the URL up to its path, so a
        /// query value that contains "Success" or "Error" does not take that branch.
        /// </summary>
        private async void webBrowser1_DocumentCompleted(object sender, EventArgs e)
        {
            Uri uri = ((PeachtreeWebViewBrowser)sender).CurrentUrl;
            // Uri equality ignores the fragment, so the start page with only a fragment added
            // still counts as the start page and is shown.
            if (uri != new Uri(_StartUrl))
            {
                if (uri.GetLeftPart(UriPartial.Path).Contains(_UriSubstringSuccess))
                {
                    HideLogon();
                    await ProcessHtmlForJWTReturnValue();
                    // ProcessHtmlForJWTReturnValue sets _Token to empty before the script runs, so
                    // a page without a jwt input ends up here and not in a null comparison.
                    if (_Token != string.Empty)
                    {
                        _Message = "Login successful.";
                        _SuccessfulLogin = true;
                        DialogResult = DialogResult.OK;
                        Close();
                    }
                    else
                    {
                        _Message = string.Concat(Constants.AUTHENTICATION_FAILURE, ". Security information is not available.");
                        _SuccessfulLogin = false;
                        DialogResult = DialogResult.Abort;
                        Close();
                    }
                }
                else if (uri.GetLeftPart(UriPartial.Path).Contains(_UriSubstringError))
                {
                    HideLogon();
                    await ProcessHtmlForErrorReasonReturnValue();
                    // The cancel marker is matched case-insensitively anywhere in the reason. A
                    // missing ErrorReason input leaves an empty string, which is reported as a
                    // failed logon.
                    if (_ErrorReason.ToLower().Contains("signoncancelled"))
                    {
                        _Message = string.Concat(Constants.AUTHENTICATION_FAILURE, ". Logon cancelled.");
                        // Cancel is the only result that AuthenticateInternal turns into a plain
                        // false return. Every other non-OK result becomes an exception.
                        DialogResult = DialogResult.Cancel;
                    }
                    else
                    {
                        _Message = string.Concat(Constants.AUTHENTICATION_FAILURE, ". Logon failed.");
                        DialogResult = DialogResult.Abort;
                    }
                    _SuccessfulLogin = false;
                    Close();
                }
                else
                {
                    ShowLogon();
                }
            }
            else
            {
                ShowLogon();
            }
        }

        /// <summary>
        /// Queries the HTML document for a hidden input named jwt.  jwt contains the authentication token used to access 
        /// the HCM gateway.
        /// </summary>
        private async Task ProcessHtmlForJWTReturnValue()
        {
            _Token = string.Empty;
            // ExecuteScriptAsync returns JSON. A missing input makes the script throw, and the
            // result is then "null".
            string innerHTML = await m_webBrowser.ExecuteScriptAsync("document.getElementsByName('jwt')[0].value");
            if (!string.IsNullOrEmpty(innerHTML) && (innerHTML != "null"))        // The parsed Html may return null as a string, hence check as a string
            {
                // This only removes the outer quotes of the JSON string. Escape sequences inside
                // the value are not decoded.
                _Token = innerHTML.Trim('"');        // The script result is returned with double quotes around the value
            }
        }

        /// <summary>
        /// Queries the HTML document for a hidden input named ErrorReason.  ErrorReason contains the detailed error
        /// if a logon fails
        /// </summary>
        private async Task ProcessHtmlForErrorReasonReturnValue()
        {
            _ErrorReason = string.Empty;
            // ExecuteScriptAsync returns JSON, so a missing ErrorReason input comes back as
            // "null".
            string innerHTML = await m_webBrowser.ExecuteScriptAsync("document.getElementsByName('ErrorReason')[0].value");
            if (!string.IsNullOrEmpty(innerHTML) && (innerHTML != "null"))        // The parsed Html may return null as a string, hence check as a string
            {
                _ErrorReason = innerHTML.Trim('"');        // The script result is returned with double quotes around the value
            }
        }
    }
}

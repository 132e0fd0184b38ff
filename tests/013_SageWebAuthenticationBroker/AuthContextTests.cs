using System;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using System.Web;
using System.Windows.Forms;
using Xunit;

namespace Sage.WebAuthenticationBroker.Tests
{
    /// <summary>
    /// A sign-in server on loopback: /authorize redirects with a code, /token answers the token
    /// requests after checking the PKCE verifier's length and the verifier against the challenge
    /// it was given.
    /// </summary>
    public sealed class AuthServer : IDisposable
    {
        private readonly HttpListener _listener = new HttpListener();
        public string Url { get; }
        public NameValueCollection LastAuthorize, LastToken;
        public string RedirectState;

        public AuthServer()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            Url = $"http://127.0.0.1:{((IPEndPoint)probe.LocalEndpoint).Port}/";
            probe.Stop();
            _listener.Prefixes.Add(Url);
            _listener.Start();
            new Thread(Serve) { IsBackground = true }.Start();
        }

        private void Serve()
        {
            while (_listener.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = _listener.GetContext(); } catch { return; }
                var path = ctx.Request.Url.AbsolutePath;
                if (path == "/authorize")
                {
                    LastAuthorize = ctx.Request.QueryString;
                    ctx.Response.StatusCode = 302;
                    ctx.Response.RedirectLocation = $"{LastAuthorize["redirect_uri"]}?code=c-1&state={RedirectState ?? LastAuthorize["state"]}";
                    ctx.Response.Close();
                    continue;
                }
                var body = new StreamReader(ctx.Request.InputStream).ReadToEnd();
                LastToken = HttpUtility.ParseQueryString(body);
                string json;
                if (LastToken["grant_type"] == "authorization_code")
                {
                    var challenge = Convert.ToBase64String(SHA256.Create().ComputeHash(Encoding.ASCII.GetBytes(LastToken["code_verifier"] ?? "")))
                        .TrimEnd('=').Replace('+', '-').Replace('/', '_');
                    // A verifier is 43 to 128 characters long; a server refuses any other.
                    var verifierLength = (LastToken["code_verifier"] ?? "").Length;
                    json = LastToken["code"] == "c-1" && challenge == LastAuthorize["code_challenge"] && verifierLength >= 43 && verifierLength <= 128
                        ? "{\"access_token\":\"a-1\",\"refresh_token\":\"r-1\",\"expires_in\":3600}" : null;
                }
                else
                {
                    json = LastToken["refresh_token"] == "r-1" ? "{\"access_token\":\"a-2\",\"refresh_token\":\"r-2\",\"scope\":\"read\"}" : null;
                }
                ctx.Response.StatusCode = json == null ? 400 : 200;
                var bytes = Encoding.UTF8.GetBytes(json ?? "invalid_grant");
                ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
                ctx.Response.Close();
            }
        }

        public void Dispose() => _listener.Close();
    }

    public class AuthContextTests : IDisposable
    {
        private readonly AuthServer _server = new AuthServer();

        public void Dispose() => _server.Dispose();

        private AuthContext NewContext() => new AuthContext
        {
            AuthorizationEndpoint = _server.Url + "authorize",
            TokenEndpoint = _server.Url + "token",
            RedirectUri = _server.Url + "callback",
            ClientId = "client-1",
            State = "st-9",
            Scope = "read write",
            CodeChallenge = "S256"
        };

        /// <summary>
        /// Plays the browser: once the broker window is open it fetches the sign-in page the
        /// window was given and hands the window the redirect the page answers with (or closes
        /// the window when <paramref name="close"/> is set).
        /// </summary>
        private static bool AuthenticateWithBrowser(AuthContext context, bool close = false)
        {
            var timer = new System.Windows.Forms.Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                // The timer keeps ticking so the dialog's message loop wakes to see it closed.
                var form = Application.OpenForms.OfType<BrokerForm>().FirstOrDefault();
                if (form == null || form.DialogResult != DialogResult.None) return;
                if (close) { form.DialogResult = DialogResult.Cancel; return; }
                var request = (HttpWebRequest)WebRequest.Create(form.RequestUri);
                request.AllowAutoRedirect = false;
                using (var response = (HttpWebResponse)request.GetResponse())
                    form.Complete(response.Headers["Location"]);
            };
            // Mono's dispatcher frame does not pump window messages, so the token request's
            // continuations must not be posted to a window-message context.
            WindowsFormsSynchronizationContext.AutoInstall = false;
            var result = false;
            var thread = new Thread(() => { timer.Start(); result = context.Authenticate(); timer.Dispose(); });
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
            Assert.True(thread.Join(20000), "The broker window did not close.");
            return result;
        }

        [Fact]
        public void Authenticate_PkceCodeExchange_ThenRefresh()
        {
            var context = NewContext();
            context.AddExtra("prompt", "login");

            Assert.True(AuthenticateWithBrowser(context), context.LastError);
            Assert.Equal(new[] { "code", "client-1", "read write", "st-9", "S256", "login" },
                new[] { "response_type", "client_id", "scope", "state", "code_challenge_method", "prompt" }.Select(k => _server.LastAuthorize[k]));
            Assert.Equal("a-1", context.AccessToken);
            Assert.True(context.AccessTokenExpires > DateTime.Now.AddMinutes(59));

            Assert.True(context.Authenticate(context.RefreshToken), context.LastError);
            Assert.Equal(new[] { "a-2", "r-2", "read" }, new[] { context.AccessToken, context.RefreshToken, context.Scope });
            Assert.Equal("refresh_token", _server.LastToken["grant_type"]);
        }

        [Fact]
        public void Authenticate_FailuresReportThroughLastError()
        {
            var context = NewContext();
            _server.RedirectState = "forged";
            Assert.False(AuthenticateWithBrowser(context));
            Assert.Equal("Invalid state returned in the redirect.", context.LastError);
            Assert.False(context.Authenticated);

            Assert.False(AuthenticateWithBrowser(context, close: true));
            Assert.Equal(new OperationCanceledException().Message, context.LastError);

            Assert.False(context.Authenticate("unknown-token"));
            Assert.Equal("invalid_grant", context.LastError);

            context.TokenEndpoint = "";
            Assert.False(context.AuthenticateClient());
            Assert.Contains("TokenEndpoint", context.LastError);
            Assert.Throws<ArgumentException>(() => context.CodeChallenge = "MD5");
        }
    }
}

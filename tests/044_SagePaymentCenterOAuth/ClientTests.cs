using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using System.Web;
using System.Windows.Forms;
using Sage.PaymentCenter.OAuth.ExtendedBrowser;
using Sage.PaymentCenter.OAuth.Interfaces;
using Xunit;

namespace Sage.PaymentCenter.OAuth.Tests
{
    public class ClientTests : IDisposable
    {
        private const string Secret = "secret-1";
        // Issued codes may hold characters that travel percent-encoded in the redirect.
        private const string Code = "c+1/=";
        private readonly HttpListener _listener = new HttpListener();
        private readonly List<string> _refreshTokensSeen = new List<string>();
        private readonly string _oldBase = Constants.BaseUrl, _oldTokens = Constants.TokensUrl, _oldAuthorize = Constants.AuthorizeUrl;
        private int _issued;

        public ClientTests()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            var url = $"http://127.0.0.1:{((IPEndPoint)probe.LocalEndpoint).Port}";
            probe.Stop();
            Constants.BaseUrl = url;
            Constants.TokensUrl = url + Constants.TokensPath;
            Constants.AuthorizeUrl = url + "/authorize";
            _listener.Prefixes.Add(url + "/");
            _listener.Start();
            new Thread(Serve) { IsBackground = true }.Start();
        }

        /// <summary>
        /// The sign-in page redirects with the code, encoded. The token service: accepts a request only when its HMAC-SHA512 signature over verb, URL,
        /// nonce and body matches the shared secret, and the code or refresh token is one it issued.
        /// </summary>
        private void Serve()
        {
            while (_listener.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = _listener.GetContext(); } catch { return; }
                if (ctx.Request.Url.AbsolutePath == "/authorize")
                {
                    ctx.Response.Redirect(ctx.Request.QueryString["redirect_uri"] + "?code=" + Uri.EscapeDataString(Code) + "&state=" + ctx.Request.QueryString["state"]);
                    ctx.Response.Close();
                    continue;
                }
                var body = new StreamReader(ctx.Request.InputStream).ReadToEnd();
                var nonce = ctx.Request.Headers["Nonce"];
                string expected;
                using (var hmac = new HMACSHA512(Encoding.ASCII.GetBytes(Secret)))
                    expected = "HMAC " + Convert.ToBase64String(hmac.ComputeHash(Encoding.ASCII.GetBytes("POST" + Constants.TokensUrl + nonce + body)));
                var form = HttpUtility.ParseQueryString(body);
                _refreshTokensSeen.Add(form["refresh_token"]);
                var ok = ctx.Request.Headers["Authorization"] == expected && form["client_id"] == "client-1"
                    && (form["grant_type"] == "refresh_token" ? form["refresh_token"] == "rt-" + _issued : form["code"] == Code);
                _issued += ok ? 1 : 0;
                ctx.Response.StatusCode = ok ? 200 : 401;
                var bytes = Encoding.UTF8.GetBytes($"{{\"access_token\":\"at-{_issued}\",\"refresh_token\":\"rt-{_issued}\",\"expires_in\":900}}");
                ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
                ctx.Response.Close();
            }
        }

        public void Dispose()
        {
            Constants.BaseUrl = _oldBase;
            Constants.TokensUrl = _oldTokens;
            Constants.AuthorizeUrl = _oldAuthorize;
            _listener.Close();
        }

        [Fact]
        public void Authorize_FromStoredRefreshToken_SignsRequestAndStoresNewTokenEncrypted()
        {
            var client = new Client("client-1", Secret, "http://127.0.0.1/done");
            var stored = (EncryptedReponse)typeof(Client).GetMethod("Encrypt", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(client, new object[] { "rt-0" });

            var first = client.Authorize("m-1", stored.Value, stored.Salt);
            Assert.Equal("at-1", first.AccessToken);
            Assert.DoesNotContain("rt-1", first.RefreshToken);
            Assert.Equal(32, first.RefreshTokenKey.Length);

            // The stored form of the new token is read back for the next renewal.
            var second = client.Authorize("m-1", first.RefreshToken, first.RefreshTokenKey);
            Assert.Equal("at-2", second.AccessToken);
            Assert.Equal(new[] { "rt-0", "rt-1" }, _refreshTokensSeen);
        }

        [Fact]
        public void Authorize_WithoutStoredToken_SignsInThroughTheLoginWindow()
        {
            var client = new Client("client-1", Secret, "http://127.0.0.1/done");
            // Plays the browser: once the login window is open it fetches the sign-in page and
            // hands the browser's BeforeNavigate2 the redirect the page answers with.
            var timer = new System.Windows.Forms.Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                var form = Application.OpenForms.OfType<LoginForm>().FirstOrDefault();
                if (form == null || form.DialogResult != DialogResult.None) return;
                var request = (HttpWebRequest)WebRequest.Create(client.GetAuthorizationUrl());
                request.AllowAutoRedirect = false;
                using (var response = (HttpWebResponse)request.GetResponse())
                    form.Controls.OfType<Browser>().Single().OnBeforeNavigate2(response.Headers["Location"]);
            };
            IAuthorizeResult result = null;
            var thread = new Thread(() => { timer.Start(); result = client.Authorize("m-1"); timer.Dispose(); });
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
            Assert.True(thread.Join(20000), "The login window did not close.");
            Assert.Equal("at-1", result.AccessToken);
            Assert.Equal(new string[] { null }, _refreshTokensSeen);
        }

        [Fact]
        public void Client_ChecksArgumentsAndBuildsAuthorizeUrl()
        {
            Assert.Throws<ArgumentNullException>(() => new Client("client-1", "", "http://127.0.0.1/done"));
            var client = new Client("client-1", Secret, "http://127.0.0.1/done");
            Assert.Throws<ArgumentNullException>(() => client.Authorize("m-1", "token", ""));
            var query = HttpUtility.ParseQueryString(new Uri(client.GetAuthorizationUrl()).Query);
            Assert.Equal(new[] { "client-1", "code", "http://127.0.0.1/done", "login" },
                new[] { query["client_id"], query["response_type"], query["redirect_uri"], query["state"] });
        }
    }
}

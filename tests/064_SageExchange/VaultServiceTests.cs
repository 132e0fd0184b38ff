using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Web.Services.Protocols;
using Sage.Exchange;
using Xunit;

namespace wsVault.Tests
{
    public class VaultServiceTests : IDisposable
    {
        private readonly HttpListener _listener = new HttpListener();
        private string _lastBody;

        public VaultServiceTests()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            var url = $"http://127.0.0.1:{((IPEndPoint)probe.LocalEndpoint).Port}/";
            probe.Stop();
            _listener.Prefixes.Add(url);
            _listener.Start();
            Properties.Settings.Default.wsVault_net_sagepayments_www_wsVault = url + "wsVault.asmx";
            new Thread(Serve) { IsBackground = true }.Start();
        }

        /// <summary>
        /// The vault service: answers VERIFY_SERVICE true for merchant M1 only, SELECT_DATA with
        /// the stored text, and a SOAP fault for anything else.
        /// </summary>
        private void Serve()
        {
            while (_listener.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = _listener.GetContext(); } catch { return; }
                _lastBody = new StreamReader(ctx.Request.InputStream).ReadToEnd();
                var ns = "https://www.sagepayments.net/web_services/wsVault/wsVault";
                string result = null, method = null;
                if (_lastBody.Contains("<VERIFY_SERVICE")) { method = "VERIFY_SERVICE"; result = _lastBody.Contains("<M_ID>M1</M_ID>") ? "true" : "false"; }
                else if (_lastBody.Contains("<SELECT_DATA") && _lastBody.Contains("<GUID>g-1</GUID>")) { method = "SELECT_DATA"; result = "card on file"; }
                var body = method == null
                    ? "<soap:Fault><faultcode>soap:Client</faultcode><faultstring>Unknown GUID</faultstring></soap:Fault>"
                    : $"<{method}Response xmlns=\"{ns}\"><{method}Result>{result}</{method}Result></{method}Response>";
                var bytes = Encoding.UTF8.GetBytes($"<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body>{body}</soap:Body></soap:Envelope>");
                ctx.Response.StatusCode = method == null ? 500 : 200;
                ctx.Response.ContentType = "text/xml; charset=utf-8";
                ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
                ctx.Response.Close();
            }
        }

        public void Dispose() => _listener.Close();

        [Fact]
        public void VaultCalls_ReachTheServiceSetting()
        {
            var vault = new VaultService();
            Assert.True(vault.VERIFY_SERVICE("M1", "K1"));
            Assert.Contains("<M_KEY>K1</M_KEY>", _lastBody);
            Assert.False(vault.VERIFY_SERVICE("M2", "K2"));
            Assert.Equal("card on file", vault.SELECT_DATA("M1", "K1", "g-1"));
            var fault = Assert.ThrowsAny<SoapException>(() => vault.SELECT_DATA("M1", "K1", "g-404"));
            Assert.Contains("Unknown GUID", fault.Message);
        }
    }
}

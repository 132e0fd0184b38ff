using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace PelvaNia.CE.SLS.Client.Tests
{
    /// <summary>Loopback licence service that refuses every request with a SOAP fault.</summary>
    internal sealed class LicenceServiceRefusing : IDisposable
    {
        private readonly HttpListener listener = new HttpListener();
        public string Url { get; }
        public string Fault { get; set; } = "Verification Mismatch: the customer is not known";
        public int Requests { get; private set; }
        public string LastRequest { get; private set; }

        public LicenceServiceRefusing()
        {
            var l = new TcpListener(IPAddress.Loopback, 0); l.Start();
            int port = ((IPEndPoint)l.LocalEndpoint).Port; l.Stop();
            Url = "http://127.0.0.1:" + port + "/LicenceService";
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            new Thread(Serve) { IsBackground = true }.Start();
        }

        private void Serve()
        {
            while (listener.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = listener.GetContext(); } catch { return; }
                using (var r = new StreamReader(ctx.Request.InputStream)) LastRequest = r.ReadToEnd();
                Requests++;
                byte[] body = Encoding.UTF8.GetBytes("<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body>" +
                    "<soap:Fault><faultcode>soap:Server</faultcode><faultstring>" + Fault + "</faultstring></soap:Fault></soap:Body></soap:Envelope>");
                ctx.Response.StatusCode = 500;
                ctx.Response.ContentType = "text/xml; charset=utf-8";
                ctx.Response.ContentLength64 = body.Length;
                ctx.Response.OutputStream.Write(body, 0, body.Length);
                ctx.Response.Close();
            }
        }

        public void Dispose() { listener.Close(); }
    }
}

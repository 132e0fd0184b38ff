using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace Sage.Ssdp.Security.Client.Tests
{
    /// <summary>Loopback update service: answers CheckForUpdates with a fixed body and serves files.</summary>
    internal sealed class UpdateServiceFake : IDisposable
    {
        private readonly HttpListener listener = new HttpListener();
        public string Prefix { get; }
        public string SoapBody { get; set; } = "";
        /// <summary>When set, picks the body from the request instead of SoapBody.</summary>
        public Func<string, string> Answer { get; set; }
        public byte[] File { get; set; } = new byte[0];
        /// <summary>Milliseconds the service waits before it answers a file request.</summary>
        public int FileDelay { get; set; }
        public string LastRequest { get; private set; }

        public UpdateServiceFake()
        {
            var l = new TcpListener(IPAddress.Loopback, 0); l.Start();
            int port = ((IPEndPoint)l.LocalEndpoint).Port; l.Stop();
            Prefix = "http://127.0.0.1:" + port + "/";
            listener.Prefixes.Add(Prefix);
            listener.Start();
            new Thread(Serve) { IsBackground = true }.Start();
        }

        private void Serve()
        {
            while (listener.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = listener.GetContext(); } catch { return; }
                byte[] body;
                if (ctx.Request.HttpMethod == "POST")
                {
                    using (var r = new StreamReader(ctx.Request.InputStream)) LastRequest = r.ReadToEnd();
                    body = Encoding.UTF8.GetBytes("<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body>"
                        + (Answer != null ? Answer(LastRequest) : SoapBody) + "</soap:Body></soap:Envelope>");
                    ctx.Response.ContentType = "text/xml; charset=utf-8";
                }
                else
                {
                    Thread.Sleep(FileDelay);
                    body = File;
                    ctx.Response.ContentType = "application/octet-stream";
                }
                try
                {
                    ctx.Response.ContentLength64 = body.Length;
                    ctx.Response.OutputStream.Write(body, 0, body.Length);
                    ctx.Response.Close();
                }
                catch (Exception) { }   // the client went away
            }
        }

        public void Dispose() { listener.Close(); }
    }
}

using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Text;
using System.Threading;
using Sage.Fenrerix.Common;
using Sage.Fenrerix.Models;
using Xunit;

namespace Sage.Fenrerix.Tests
{
    public class QuickInvoiceTests : IDisposable
    {
        private readonly HttpListener _listener = new HttpListener();
        private readonly List<string> _requests = new List<string>();
        private readonly string _dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
        private readonly string[] _baseUrls;
        private readonly string _oldSandbox;

        public QuickInvoiceTests()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            var url = $"http://127.0.0.1:{((IPEndPoint)probe.LocalEndpoint).Port}";
            probe.Stop();
            _listener.Prefixes.Add(url + "/");
            _listener.Start();
            new Thread(Serve) { IsBackground = true }.Start();

            // The sandbox environment and its developer id come from the library's config file;
            // the sandbox address is pointed at the local server.
            File.WriteAllText(typeof(Client).Assembly.Location + ".config",
                "<?xml version=\"1.0\"?><configuration><appSettings><add key=\"Environment\" value=\"Sandbox\"/><add key=\"DeveloperId\" value=\"dev-1\"/></appSettings></configuration>");
            _baseUrls = (string[])typeof(Constants).GetField("_apiBaseUrl", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null);
            _oldSandbox = _baseUrls[1];
            _baseUrls[1] = url;
            Directory.CreateDirectory(_dir);
        }

        /// <summary>
        /// The invoicing service: checks the three credential headers, records each request and
        /// answers a create with invoice q-1.
        /// </summary>
        private void Serve()
        {
            while (_listener.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = _listener.GetContext(); } catch { return; }
                var req = ctx.Request;
                var body = new StreamReader(req.InputStream, Encoding.UTF8).ReadToEnd();
                lock (_requests) _requests.Add($"{req.HttpMethod} {req.Url.AbsolutePath} {req.ContentType}\n{body}");
                var ok = req.Headers["developer-id"] == "dev-1" && req.Headers["user-id"] == "u-1" && req.Headers["user-api-key"] == "key-1";
                var json = req.Url.AbsolutePath.EndsWith("/files") ? "{\"file\":{\"id\":\"f-1\",\"name\":\"a.pdf\"}}"
                    : req.Url.AbsolutePath.EndsWith("/resend") ? "{\"quickinvoiceemailresponse\":{\"success\":true}}"
                    : "{\"quickinvoice\":{\"id\":\"q-1\",\"title\":\"Spring\"}}";
                ctx.Response.StatusCode = ok ? 200 : 401;
                var bytes = Encoding.UTF8.GetBytes(ok ? json : "{\"errors\":\"bad credentials\"}");
                ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
                ctx.Response.Close();
            }
        }

        public void Dispose()
        {
            _baseUrls[1] = _oldSandbox;
            File.Delete(typeof(Client).Assembly.Location + ".config");
            _listener.Close();
            Directory.Delete(_dir, true);
        }

        private string Pdf(string name, int size)
        {
            var path = Path.Combine(_dir, name);
            File.WriteAllBytes(path, new byte[size]);
            return path;
        }

        private static QuickInvoiceEntity Invoice(params string[] files)
        {
            var invoice = new QuickInvoiceEntity { Title = "Spring", ContactId = "c-1", ItemList = new Dictionary<string, double> { { "Widget", 2.5 }, { "Bolt", 1 } } };
            foreach (var f in files) invoice.Files.Add(f);
            return invoice;
        }

        [Fact]
        public void Create_WithAttachedFile_SendsOneMultipartForm()
        {
            using (var client = new Client("u-1", "key-1"))
            {
                var created = client.QuickInvoices.Create(Invoice(Pdf("a.pdf", 1000))).Result;

                Assert.Equal("q-1", created.Id);
                var request = Assert.Single(_requests);
                Assert.StartsWith("POST /v2/quickinvoices multipart/form-data", request);
                Assert.Contains("quickinvoice[item_list][Widget]", request);
                Assert.Contains("quickinvoice[files][0]", request);
                Assert.Contains("a.pdf", request);
            }
        }

        [Fact]
        public void Create_ItemNeedingEncoding_PostsJsonThenUploadsFiles()
        {
            using (var client = new Client("u-1", "key-1"))
            {
                var invoice = Invoice(Pdf("a.pdf", 10), Pdf("b.PDF", 10));
                invoice.ItemList.Add("Café \"deluxe\"", 4);

                Assert.Equal("q-1", client.QuickInvoices.Create(invoice).Result.Id);
                Assert.Equal(new[] { "POST /v2/quickinvoices application/json", "POST /v2/quickinvoices/q-1/files", "POST /v2/quickinvoices/q-1/files" },
                    _requests.ConvertAll(r => r.Substring(0, r.IndexOf(r.Contains("application/json") ? "; " : " multipart"))));
            }
        }

        [Fact]
        public void Create_WithAttachedFile_SendsAmountsWithAPointUnderAnyCulture()
        {
            var saved = Thread.CurrentThread.CurrentCulture;
            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
            try
            {
                using (var client = new Client("u-1", "key-1"))
                {
                    var invoice = Invoice(Pdf("a.pdf", 10));
                    invoice.SinglePaymentMinimumAmount = 10.75;
                    client.QuickInvoices.Create(invoice).Wait();

                    var request = Assert.Single(_requests);
                    Assert.Matches("item_list\\]\\[Widget\\][^\\n]*\\n([^\\r\\n]+\\r\\n)*\\r\\n2\\.5\\r\\n", request);
                    Assert.Matches("single_payment_min_amount\\][^\\n]*\\n([^\\r\\n]+\\r\\n)*\\r\\n10\\.75\\r\\n", request);
                }
            }
            finally { Thread.CurrentThread.CurrentCulture = saved; }
        }

        [Fact]
        public void Update_AfterReset_SendsOnlyTheFieldsAssignedSince()
        {
            using (var client = new Client("u-1", "key-1"))
            {
                var location = new LocationEntity { LocationApiId = "api-7", Name = "North" };
                location.Reset();
                location.Name = "South";
                client.Locations.Update("l-1", location).Wait();

                var invoice = new QuickInvoiceEntity { Title = "Spring", SsnLastFour = "6789" };
                invoice.Reset();
                invoice.Title = "Summer";
                client.QuickInvoices.Update("q-1", invoice).Wait();

                Assert.Equal(2, _requests.Count);
                Assert.Equal("{\"location\":{\"name\":\"South\"}}", _requests[0].Substring(_requests[0].IndexOf('\n') + 1));
                Assert.Equal("{\"quickinvoice\":{\"title\":\"Summer\"}}", _requests[1].Substring(_requests[1].IndexOf('\n') + 1));
            }
        }

        [Theory]
        [InlineData(5242881, ".pdf", typeof(ArgumentOutOfRangeException))]
        [InlineData(10, ".txt", typeof(ArgumentOutOfRangeException))]
        [InlineData(-1, ".pdf", typeof(FileNotFoundException))]
        public void Create_RefusedFile_SendsNothing(int size, string ext, Type error)
        {
            using (var client = new Client("u-1", "key-1"))
            {
                var file = size < 0 ? Path.Combine(_dir, "missing.pdf") : Pdf("big" + ext, size);
                var ex = Assert.Throws<AggregateException>(() => client.QuickInvoices.Create(Invoice(file)).Wait());
                Assert.IsType(error, ex.InnerException);
                Assert.Empty(_requests);
            }
        }

        [Fact]
        public void Preflight_WrongKey_ReportsServerStatus()
        {
            using (var client = new Client("u-1", "key-1"))
                Assert.Equal(200, client.PreflightCheck());
            using (var client = new Client("u-1", "wrong"))
                Assert.Equal(401, client.PreflightCheck());
        }
    }
}

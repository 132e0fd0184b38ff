using System;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Security.Cryptography;
using System.Text;
using System.Threading.Tasks;
using System.Web;
using Sage.PaymentCenter.Merchant;
using Xunit;

namespace Sage.PaymentCenter.Tests
{
    public class ModelEncryptorTests
    {
        private static readonly RSACryptoServiceProvider Rsa = new RSACryptoServiceProvider(2048);

        [Fact]
        public void Encode_EncryptsEachFilledFieldWithOneNonce()
        {
            var model = new MerchantApplicationModel("app-1") { CustomerId = "C100", SerialNo = "SN9", BusinessCity = "Austin", HideActivation = "yes" };
            string form = new ModelEncryptor(Rsa.ToXmlString(false)).Encode(model);

            var pairs = form.Split('&').Select(p => p.Split(new[] { '=' }, 2))
                .ToDictionary(p => p[0], p => Encoding.Unicode.GetString(Rsa.Decrypt(Convert.FromBase64String(HttpUtility.UrlDecode(p[1])), false)).Split('|'));
            Assert.Equal(new[] { "b", "p", "sn", "ha", "bc" }, pairs.Keys.ToArray());
            Assert.Equal(new[] { "C100", "app-1", "SN9", "True", "Austin" }, pairs.Values.Select(v => v[0]).ToArray());
            Assert.Single(pairs.Values.Select(v => v[1]).Distinct());
        }

        [Fact]
        public void Encode_MissingRequiredField_Throws()
        {
            var ex = Assert.Throws<ApplicationException>(() => new ModelEncryptor(Rsa.ToXmlString(false)).Encode(new DashboardModel { AccessToken = "t" }));
            Assert.Contains("GatewayId", ex.Message);
        }

        [Fact]
        public void ValidatingSetters_NormaliseOrReject()
        {
            var m = new MerchantApplicationModel { HideActivation = "NO", AcceptsCreditCards = " true ", RecurringBillingProductService = "quarterly", PercentageInPersonSales = "050", FederalTaxId = "123456789" };
            Assert.Equal(new[] { "False", "True", "Quarterly", "050", "123456789" },
                new[] { m.HideActivation, m.AcceptsCreditCards, m.RecurringBillingProductService, m.PercentageInPersonSales, m.FederalTaxId });

            Assert.Throws<ArgumentOutOfRangeException>(() => m.FederalTaxId = "12-345");
            Assert.Equal("123456789", m.FederalTaxId);
            Assert.Throws<ArgumentOutOfRangeException>(() => m.PercentageInPersonSales = "101");
            Assert.Throws<ArgumentOutOfRangeException>(() => m.PercentageInPersonSales = "50.5");
            Assert.Throws<ArgumentOutOfRangeException>(() => m.HideActivation = "maybe");
            Assert.Throws<ArgumentOutOfRangeException>(() => m.RecurringBillingProductService = "Weekly");
            Assert.Throws<ArgumentOutOfRangeException>(() => m.ProcessedAmount = "ten");
        }
    }

    public class MerchantAccountTests : IDisposable
    {
        private readonly HttpListener _listener = new HttpListener();
        private readonly string _oldBaseUrl = MerchantAccount.BaseUrl;

        public MerchantAccountTests()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            MerchantAccount.BaseUrl = $"http://127.0.0.1:{port}";
            _listener.Prefixes.Add(MerchantAccount.BaseUrl + "/");
            _listener.Start();
        }

        public void Dispose()
        {
            MerchantAccount.BaseUrl = _oldBaseUrl;
            _listener.Close();
        }

        [Fact]
        public void GetStatus_SendsBearerTokenAndReadsStatus()
        {
            string path = null, auth = null;
            var server = Task.Run(() =>
            {
                var ctx = _listener.GetContext();
                path = ctx.Request.Url.AbsolutePath;
                auth = ctx.Request.Headers["Authorization"];
                var body = Encoding.UTF8.GetBytes("{\"BpId\":\"C100\",\"SerialNumber\":\"SN9\",\"Status\":\"Approved\",\"GatewayId\":\"G1\"}");
                ctx.Response.StatusCode = 200;
                ctx.Response.OutputStream.Write(body, 0, body.Length);
                ctx.Response.Close();
            });

            var result = MerchantAccount.GetStatus("tok123", 5000);

            Assert.Equal("/paymentcenter/api/v1/MerchantApplication/Status", path);
            Assert.Equal("Bearer tok123", auth);
            Assert.Equal(200, result.StatusCode);
            Assert.Equal("tok123", result.ApiToken);
            Assert.Equal(new[] { "C100", "SN9", "Approved", "G1" },
                new[] { result.MerchantStatus.CustomerId, result.MerchantStatus.SerialNo, result.MerchantStatus.Status, result.MerchantStatus.GatewayId });
            server.Wait();
        }

        [Fact]
        public void GetStatus_EmptyBody_KeepsEmptyResult()
        {
            Task.Run(() => { var ctx = _listener.GetContext(); ctx.Response.StatusCode = 401; ctx.Response.Close(); });
            var result = MerchantAccount.GetStatus("bad", 5000);
            Assert.Equal(401, result.StatusCode);
            Assert.NotNull(result.MerchantStatus);
            Assert.Null(result.MerchantStatus.Status);
        }

        [Fact]
        public void GetStatus_NoAnswerInTime_ThrowsInnermostCause()
        {
            Task.Run(() => { try { _listener.GetContext(); } catch { } });
            var ex = Record.Exception(() => MerchantAccount.GetStatus("tok", 300));
            Assert.True(ex is TaskCanceledException || ex is TimeoutException, ex?.GetType().FullName);
        }

        [Fact]
        public void GetStatus_EmptyToken_Throws()
        {
            Assert.Throws<ArgumentNullException>(() => MerchantAccount.GetStatus("", 1000));
        }
    }
}

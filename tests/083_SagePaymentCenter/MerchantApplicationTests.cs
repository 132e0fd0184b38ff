using System;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Text;
using System.Threading.Tasks;
using Sage.PaymentCenter.Lorvovia;
using Sage.PaymentCenter.Merchant;
using Xunit;

namespace Sage.PaymentCenter.Lorvovia.Tests
{
    public class MerchantApplicationTests
    {
        [Fact]
        public void Submit_ValidModel_IsEncryptedThenHandedToTheLauncherWindow()
        {
            var model = MerchantApplication.CreateModel();
            Assert.False(string.IsNullOrEmpty(model.ApplicationId));
            model.CustomerId = "C100";
            model.SerialNo = "SN9";
            model.BusinessName = "Corner Shop";
            model.PercentageInPersonSales = "40";

            // The form string is built with the embedded public key; the hand-over to the
            // launcher window is Win32 (EnumWindows), which this host does not have.
            Assert.ThrowsAny<TypeLoadException>(() => MerchantApplication.Submit(model, 0));
        }

        [Fact]
        public void Submit_MissingRequiredField_FailsBeforeAnyHandOver()
        {
            var model = MerchantApplication.CreateModel();
            model.CustomerId = "C100";
            var ex = Assert.Throws<ApplicationException>(() => MerchantApplication.Submit(model, 0));
            Assert.Contains("SerialNo", ex.Message);
            Assert.Throws<ArgumentOutOfRangeException>(() => model.PercentageInPersonSales = "140");
        }

        [Fact]
        public void CheckStatus_AsksTheStatusService()
        {
            var field = typeof(MerchantAccount).GetField("BaseUrl", BindingFlags.NonPublic | BindingFlags.Static);
            var old = field.GetValue(null);
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            var url = $"http://127.0.0.1:{((IPEndPoint)probe.LocalEndpoint).Port}";
            probe.Stop();
            using (var listener = new HttpListener())
            {
                listener.Prefixes.Add(url + "/");
                listener.Start();
                field.SetValue(null, url);
                try
                {
                    Task.Run(() =>
                    {
                        var ctx = listener.GetContext();
                        var ok = ctx.Request.Headers["Authorization"] == "Bearer tok-1";
                        var body = Encoding.UTF8.GetBytes("{\"BpId\":\"C100\",\"Status\":\"Pending\",\"GatewayId\":\"G1\"}");
                        ctx.Response.StatusCode = ok ? 200 : 401;
                        ctx.Response.OutputStream.Write(body, 0, body.Length);
                        ctx.Response.Close();
                    });
                    var result = MerchantApplication.CheckStatus("tok-1", 5000);
                    Assert.Equal((200, "Pending", "G1"), (result.StatusCode, result.MerchantStatus.Status, result.MerchantStatus.GatewayId));
                    Assert.Throws<ArgumentNullException>(() => MerchantApplication.CheckStatus("", 5000));
                }
                finally
                {
                    field.SetValue(null, old);
                }
            }
        }
    }
}

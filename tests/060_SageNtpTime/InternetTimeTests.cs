using System;
using System.Net;
using System.Net.Http;
using System.Net.Sockets;
using System.Threading.Tasks;
using Xunit;

namespace Sage.Ntp.Time.Tests
{
    // The two built-in time sources are pointed at servers this test runs on loopback.
    public class InternetTimeTests : IDisposable
    {
        private readonly string _oldGovernment = InternetTime.GovernmentTime;
        private readonly string _oldWindows = InternetTime.WindowsTime;

        public void Dispose()
        {
            InternetTime.GovernmentTime = _oldGovernment;
            InternetTime.WindowsTime = _oldWindows;
        }

        private static int FreePort()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            return port;
        }

        private static void UseSources(string source)
        {
            InternetTime.GovernmentTime = source;
            InternetTime.WindowsTime = source;
        }

        [Fact]
        public void GetDateTime_ReadsNtpTransmitTimestamp()
        {
            var sent = new DateTime(2024, 1, 2, 3, 4, 5);
            ulong seconds = (ulong)(sent - new DateTime(1900, 1, 1)).TotalSeconds;
            using (var server = new UdpClient(new IPEndPoint(IPAddress.Loopback, 123)))
            {
                Task.Run(() =>
                {
                    for (int i = 0; i < 2; i++)
                    {
                        var from = new IPEndPoint(IPAddress.Any, 0);
                        byte[] request = server.Receive(ref from);
                        var reply = new byte[48];
                        reply[0] = 0x1C;
                        for (int b = 0; b < 4; b++) reply[43 - b] = (byte)(seconds >> (8 * b));
                        reply[44] = 0x80; // half a second
                        server.Send(reply, reply.Length, from);
                    }
                });
                UseSources("127.0.0.1");

                var time = new InternetTime { UseDnsServers = false };
                Assert.Equal(sent.AddMilliseconds(500), time.GetDateTime(5000));
            }
        }

        [Fact]
        public void GetDateTime_UnresolvableServer_AsksTheOthers()
        {
            using (var server = new UdpClient(new IPEndPoint(IPAddress.Loopback, 123)))
            {
                Task.Run(() =>
                {
                    var from = new IPEndPoint(IPAddress.Any, 0);
                    server.Receive(ref from);
                    var reply = new byte[48];
                    reply[43] = 1; // one second after 1900-01-01
                    server.Send(reply, reply.Length, from);
                });
                InternetTime.GovernmentTime = "nosuchhost.invalid";
                InternetTime.WindowsTime = "127.0.0.1";

                var time = new InternetTime { UseDnsServers = false };
                Assert.Equal(new DateTime(1900, 1, 1, 0, 0, 1), time.GetDateTime(5000));
            }
        }

        [Fact]
        public void GetDateTime_AsksAServerAtAnIPv6Address()
        {
            using (var server = new UdpClient(new IPEndPoint(IPAddress.IPv6Loopback, 123)))
            {
                Task.Run(() =>
                {
                    var from = new IPEndPoint(IPAddress.IPv6Any, 0);
                    server.Receive(ref from);
                    var reply = new byte[48];
                    reply[43] = 1;
                    server.Send(reply, reply.Length, from);
                });
                UseSources("::1");

                var time = new InternetTime { UseDnsServers = false };
                Assert.Equal(new DateTime(1900, 1, 1, 0, 0, 1), time.GetDateTime(5000));
            }
        }

        [Fact]
        public void GetDateString_UsesHttpDateHeader()
        {
            string url = $"http://127.0.0.1:{FreePort()}/";
            using (var listener = new HttpListener())
            {
                listener.Prefixes.Add(url);
                listener.Start();
                Task.Run(() =>
                {
                    while (listener.IsListening)
                    {
                        var ctx = listener.GetContext();
                        ctx.Response.Headers.Add(HttpResponseHeader.Date, "Tue, 02 Jan 2024 03:04:05 GMT");
                        ctx.Response.Close();
                    }
                });
                UseSources(url);

                var time = new InternetTime { UseDnsServers = false };
                Assert.Equal("2024-01-02 03:04:05", time.GetDateString("yyyy-MM-dd HH:mm:ss", false, 5000));
            }
        }

        [Fact]
        public void GetDateTime_NoServer_ThrowsOrFallsBackToPcTime()
        {
            UseSources($"http://127.0.0.1:{FreePort()}/");
            var time = new InternetTime { UseDnsServers = false };

            Assert.ThrowsAny<HttpRequestException>(() => time.GetDateTime(5000));

            time.UsePcTimeOnFailure = true;
            var before = DateTime.UtcNow;
            var got = time.GetDateTime(5000);
            Assert.InRange(got, before, DateTime.UtcNow);
        }
    }
}

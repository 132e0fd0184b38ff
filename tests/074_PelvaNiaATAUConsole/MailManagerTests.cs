using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Text;
using System.Threading;
using PelvaNia.AT_AU.Util;
using Xunit;

namespace PelvaNia.AT_AU.Console.Tests
{
    /// <summary>Loopback SMTP server that takes one session and keeps what the client said.</summary>
    internal sealed class SmtpListenerFake : IDisposable
    {
        private readonly TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
        private readonly Thread thread;
        public readonly StringBuilder Session = new StringBuilder();
        public int Port => ((IPEndPoint)listener.LocalEndpoint).Port;

        public SmtpListenerFake()
        {
            listener.Start();
            thread = new Thread(() =>
            {
                using (TcpClient client = listener.AcceptTcpClient())
                using (var reader = new StreamReader(client.GetStream()))
                using (var writer = new StreamWriter(client.GetStream()) { AutoFlush = true, NewLine = "\r\n" })
                {
                    writer.WriteLine("220 localhost");
                    bool data = false;
                    for (string line = reader.ReadLine(); line != null; line = reader.ReadLine())
                    {
                        Session.AppendLine(line);
                        if (data) { if (line == ".") { data = false; writer.WriteLine("250 queued"); } continue; }
                        if (line.StartsWith("DATA")) { data = true; writer.WriteLine("354 go on"); }
                        else if (line.StartsWith("QUIT")) { writer.WriteLine("221 bye"); break; }
                        else writer.WriteLine("250 OK");
                    }
                }
            }) { IsBackground = true };
            thread.Start();
        }

        public string WaitForSession() { thread.Join(5000); return Session.ToString(); }
        public void Dispose() { listener.Stop(); }
    }

    [Collection("storage")]
    public class MailManagerTests : IDisposable
    {
        private readonly string root = Path.Combine(Path.GetTempPath(), "saum" + Guid.NewGuid().ToString("N"));

        public MailManagerTests()
        {
            typeof(SAU_Environment).GetField("StorageFolder", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, root);
        }

        public void Dispose() { try { Directory.Delete(root, true); } catch { } }

        private static void Settings(int port, string downloaded)
        {
            var env = new SAU_Environment(isAdmin: true);
            env.smtp.server = "127.0.0.1";
            env.smtp.port = port.ToString();
            env.smtp.from = "sau@example.com";
            env.emailnotification.available = "ops@example.com";
            env.emailnotification.downloaded = downloaded;
            Assert.True(env.StoreMe());
        }

        [Fact]
        public void TestMailGoesToEveryRecipientOfTheList()
        {
            using (var smtp = new SmtpListenerFake())
            {
                Settings(smtp.Port, "a@example.com; ;b@example.com;");
                var mm = new MailManager();
                string body = mm.getBody(2, "Test Product", null, string.Empty);
                Assert.StartsWith("This is a test message for Updates downloaded", body);
                mm.sendEmail(2, "Test Product", body, @"C:\TestPath\");

                string session = smtp.WaitForSession();
                Assert.Contains("MAIL FROM:<sau@example.com>", session);
                Assert.Contains("RCPT TO:<a@example.com>", session);
                Assert.Contains("RCPT TO:<b@example.com>", session);
                Assert.DoesNotContain("ops@example.com", session);
                Assert.Contains("Updates Downloaded: Test Product", session);
                Assert.Contains(@"C:\TestPath\", session);
            }
        }

        [Fact]
        public void BodyListsTheFinishedUpdatesWithTheOverallStatus()
        {
            var mpi = new ManagedProductInfo { ProductId = "ProdA", DisplayName = "ProdA Suite", VersionId = "1.0" };
            var rows = new List<BindingProduct>
            {
                new BindingProduct(mpi, new SoftwareUpdate { FriendlyName = "Spring", VersionId = "2.0" }, SAU_Download.dnActions.Default, ""),
                new BindingProduct(mpi, new SoftwareUpdate { FriendlyName = "Summer", VersionId = "3.0" }, SAU_Download.dnActions.Default, "")
            };
            string body = new MailManager().getBody(3, "ProdA Suite", rows, "None Available");
            Assert.Contains("Current overall status for updates for this computer is None Available.", body);
            Assert.Contains("ProdA Suite - Spring 2.0", body);
            Assert.Contains("ProdA Suite - Summer 3.0", body);
        }

        [Fact]
        public void RecipientListsAreReadByNumber_UnknownNumberGivesNone()
        {
            Settings(25, "x@example.com;y@example.com");
            var mm = new MailManager();
            Assert.Equal(new[] { "ops@example.com" }, mm.addEmailsToList(1));
            Assert.Equal(new[] { "x@example.com", "y@example.com" }, mm.addEmailsToList(2));
            Assert.Empty(mm.addEmailsToList(3));
            Assert.Empty(mm.addEmailsToList(9));
        }
    }
}

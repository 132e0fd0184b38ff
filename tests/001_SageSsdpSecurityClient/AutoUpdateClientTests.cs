using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using ICSharpCode.SharpZipLib.Zip;
using Org.BouncyCastle.Asn1.X509;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Generators;
using Org.BouncyCastle.Crypto.Operators;
using Org.BouncyCastle.Math;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.X509;
using Sage.Ssdp.Security.Client.Sdk;
using Xunit;

namespace Sage.Ssdp.Security.Client.Tests
{
    public class AutoUpdateClientTests : IDisposable
    {
        private readonly string dir = Path.Combine(Path.GetTempPath(), "auc" + Guid.NewGuid().ToString("N"));
        private readonly UpdateServiceFake service = new UpdateServiceFake();

        public void Dispose() { service.Dispose(); try { Directory.Delete(dir, true); } catch { } }

        private static (string certBase64, AsymmetricKeyParameter key) MakeSigner()
        {
            var gen = new RsaKeyPairGenerator();
            gen.Init(new KeyGenerationParameters(new SecureRandom(), 1024));
            AsymmetricCipherKeyPair pair = gen.GenerateKeyPair();
            var cg = new X509V3CertificateGenerator();
            cg.SetSerialNumber(BigInteger.One);
            cg.SetIssuerDN(new X509Name("CN=Publisher"));
            cg.SetSubjectDN(new X509Name("CN=Publisher"));
            cg.SetNotBefore(DateTime.UtcNow.AddDays(-1));
            cg.SetNotAfter(DateTime.UtcNow.AddDays(1));
            cg.SetPublicKey(pair.Public);
            var cert = cg.Generate(new Asn1SignatureFactory("SHA256WITHRSA", pair.Private));
            return (Convert.ToBase64String(cert.GetEncoded()), pair.Private);
        }

        private static byte[] SignedArchive(byte[] payload, AsymmetricKeyParameter key)
        {
            ISigner signer = SignerUtilities.GetSigner("SHA256WITHRSA");
            signer.Init(true, key);
            signer.BlockUpdate(payload, 0, payload.Length);
            byte[] sig = Encoding.ASCII.GetBytes(Convert.ToBase64String(signer.GenerateSignature()));
            var ms = new MemoryStream();
            using (var zip = new ZipOutputStream(ms) { IsStreamOwner = false })
            {
                zip.PutNextEntry(new ZipEntry("setup.exe")); zip.Write(payload, 0, payload.Length);
                zip.PutNextEntry(new ZipEntry("setup.exe.sig")); zip.Write(sig, 0, sig.Length);
            }
            return ms.ToArray();
        }

        private string OneUpdate(string certificate, long size) =>
            "<CheckForUpdatesResponse xmlns=\"urn:update-service\"><SoftwareUpdateBundle><Name>Spring</Name><SoftwareUpdate>" +
            "<ProductID>Acct</ProductID><VersionID>12.1</VersionID><UpdateID>7</UpdateID><UpdateTypeID>Patch</UpdateTypeID>" +
            "<FriendlyName>Patch 7</FriendlyName><Description>fixes</Description><UpdateFile><FileName>upd.zip</FileName>" +
            "<FileSize>" + size + "</FileSize><DownloadLink><URI>" + service.Prefix + "files/upd.zip</URI></DownloadLink>" +
            "<DownloadVerification><Signature>" + certificate + "</Signature></DownloadVerification></UpdateFile>" +
            "</SoftwareUpdate></SoftwareUpdateBundle><Attributes><Attribute><Key>news</Key><Value>v</Value></Attribute></Attributes></CheckForUpdatesResponse>";

        private AutoUpdateClient NewClient() =>
            new AutoUpdateClient { UpdateServiceUri = service.Prefix + "UpdateService", DownloadDir = dir, DownloadActivityTimeout = 5000 };

        [Fact]
        public void CheckDownloadVerifyAndUnpack()
        {
            var (cert, key) = MakeSigner();
            byte[] payload = Encoding.ASCII.GetBytes("installer bytes");
            service.File = SignedArchive(payload, key);
            service.SoapBody = OneUpdate(cert, service.File.Length);
            using (var client = NewClient())
            {
                ICheckForUpdateResponse resp = client.CheckForUpdatesWithFeeds("Acct", "12.0", DateTime.Now);
                Assert.Contains("<ProductID>Acct</ProductID>", service.LastRequest);
                Assert.Contains("SSDPattrrequest", service.LastRequest);
                ISoftwareUpdate u = Assert.Single(resp.Updates);
                Assert.Equal("Patch 7", u.FriendlyName);
                Assert.Equal("news", Assert.Single(resp.Feeds).Key);

                var progress = new List<int>();
                bool? done = null;
                client.ProgressUpdated += (int id, ISoftwareUpdate up, int p, int b, ref bool cancel) => progress.Add(p);
                client.DownloadCompleted += (id, up, ok, msg) => done = ok;
                client.DownloadUpdate(u);
                Assert.True(done);
                Assert.Equal(100, progress[progress.Count - 1]);

                Assert.Equal("", client.VerifyAndUnpack(u, "upd.zip"));
                Assert.Equal(payload, File.ReadAllBytes(Path.Combine(dir, "setup.exe")));
            }
        }

        [Fact]
        public void SignatureOfAnotherSignerIsRefusedAndFilesRemoved()
        {
            var (cert, _) = MakeSigner();
            var (_, otherKey) = MakeSigner();
            service.File = SignedArchive(Encoding.ASCII.GetBytes("tampered"), otherKey);
            service.SoapBody = OneUpdate(cert, service.File.Length);
            using (var client = NewClient())
            {
                ISoftwareUpdate u = Assert.Single(client.CheckForUpdates("Acct", "12.0"));
                client.DownloadUpdate(u);
                string error = client.VerifyAndUnpack(u, "upd.zip");
                Assert.StartsWith("SecurityException", error);
                Assert.False(File.Exists(Path.Combine(dir, "setup.exe")));
                Assert.False(File.Exists(Path.Combine(dir, "upd.zip")));
            }
        }

        [Fact]
        public void StalledDownloadTimesOutAndIsCancelled()
        {
            var (cert, key) = MakeSigner();
            service.File = SignedArchive(Encoding.ASCII.GetBytes("late bytes"), key);
            service.SoapBody = OneUpdate(cert, service.File.Length);
            service.FileDelay = 1500;
            using (var client = NewClient())
            {
                client.DownloadActivityTimeout = 300;
                ISoftwareUpdate u = Assert.Single(client.CheckForUpdates("Acct", "12.0"));
                string message = null;
                client.DownloadCompleted += (id, up, ok, msg) => message = ok + " " + msg;
                client.DownloadUpdate(u);
                Assert.Equal("False Download has timed out.", message);

                // The file arrives after the timeout; the cancelled download leaves nothing behind.
                System.Threading.Thread.Sleep(2500);
                Assert.False(File.Exists(Path.Combine(dir, "upd.zip")));
            }
        }

        [Fact]
        public void UnreachableServiceGivesNoUpdatesAndUnknownUpdateCannotBeVerified()
        {
            service.Dispose();
            using (var client = NewClient())
            {
                ICheckForUpdateResponse resp = client.CheckForUpdatesWithFeeds("Acct", "12.0", DateTime.Now);
                Assert.Null(resp.Updates);
                Assert.False(resp.Success);
                var stray = new Sdk.SoftwareUpdateFile("b", new Sdk.CheckForUpdatesWS.SoftwareUpdate { ProductID = "X", VersionID = "1", UpdateID = "2" });
                Assert.Contains("cannot be verified", client.VerifyAndUnpack(stray, "x.zip"));
                Assert.Throws<ArgumentException>(() => client.CheckForUpdates("", "1"));
            }
        }
    }
}

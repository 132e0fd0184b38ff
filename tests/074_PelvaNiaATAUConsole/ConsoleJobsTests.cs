using System;
using System.CodeDom.Compiler;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using ICSharpCode.SharpZipLib.Zip;
using Microsoft.CSharp;
using Org.BouncyCastle.Asn1.X509;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Generators;
using Org.BouncyCastle.Crypto.Operators;
using Org.BouncyCastle.Math;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.X509;
using PelvaNia.AT_AU.Util;
using Sage.Ssdp.Security.Client.Tests;
using Xunit;

namespace PelvaNia.AT_AU.Console.Tests
{
    [Collection("storage")]
    public class ConsoleJobsTests : IDisposable
    {
        private readonly string root = Path.Combine(Path.GetTempPath(), "sauc" + Guid.NewGuid().ToString("N"));

        public ConsoleJobsTests()
        {
            typeof(SAU_Environment).GetField("StorageFolder", BindingFlags.NonPublic | BindingFlags.Static)
                .SetValue(null, Path.Combine(root, "storage"));
            SynchronizationContext.SetSynchronizationContext(new SynchronizationContext());
        }

        public void Dispose() { try { Directory.Delete(root, true); } catch { } }

        private void Plugin(string productId)
        {
            string dir = Path.Combine(root, "PlugIns", productId);
            Directory.CreateDirectory(dir);
            string snk = Path.Combine(root, productId + ".snk");
            using (var rsa = new RSACryptoServiceProvider(1024)) File.WriteAllBytes(snk, rsa.ExportCspBlob(true));
            var options = new CompilerParameters { OutputAssembly = Path.Combine(dir, productId + ".dll"), CompilerOptions = "/keyfile:\"" + snk + "\"" };
            options.ReferencedAssemblies.Add("System.dll");
            string src = "namespace PelvaNia.AT_AU.Util { public interface IManagedProduct3 {} public class Attribute { public string Key {get;set;} public string Value {get;set;} } }" +
                "public class P : PelvaNia.AT_AU.Util.IManagedProduct3 { public string ProductId => \"" + productId + "\"; public string VersionId => \"1.0\";" +
                "public string SerialNumber => \"S1\"; public string ClientId => \"C\"; public string Locale => \"en\"; public string DisplayName => \"" + productId + " Suite\";" +
                "public bool IsNotifyOnly => false; public bool IsInstalled => true; public string[] Executables => new string[0]; public string CloseProduct() => \"closed\";" +
                "public string ProductLineName => \"Line\"; public long ExpiryGap => 30; public PelvaNia.AT_AU.Util.Attribute[] Attributes => null;" +
                "public string PreInstallActions() => \"pre\"; public string PostInstallActions() => \"post\"; public bool IsSubscription => false;" +
                "public string InvoiceSearchParms => \"\"; public System.DateTime CurrentSubscriptionExpriy => System.DateTime.Today; public string ProcessSubscription(System.DateTime d) => \"\"; }";
            CompilerResults r = new CSharpCodeProvider().CompileAssemblyFromSource(options, src);
            Assert.False(r.Errors.HasErrors, string.Join("\n", r.Errors.Cast<CompilerError>()));
        }

        private static (string cert, AsymmetricKeyParameter key) Signer()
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
            return (Convert.ToBase64String(cg.Generate(new Asn1SignatureFactory("SHA256WITHRSA", pair.Private)).GetEncoded()), pair.Private);
        }

        private static byte[] SignedArchive(string entry, byte[] payload, AsymmetricKeyParameter key)
        {
            ISigner signer = SignerUtilities.GetSigner("SHA256WITHRSA");
            signer.Init(true, key);
            signer.BlockUpdate(payload, 0, payload.Length);
            byte[] sig = Encoding.ASCII.GetBytes(Convert.ToBase64String(signer.GenerateSignature()));
            var ms = new MemoryStream();
            using (var zip = new ZipOutputStream(ms) { IsStreamOwner = false })
            {
                zip.PutNextEntry(new ZipEntry(entry)); zip.Write(payload, 0, payload.Length);
                zip.PutNextEntry(new ZipEntry(entry + ".sig")); zip.Write(sig, 0, sig.Length);
            }
            return ms.ToArray();
        }

        private static string Offer(UpdateServiceFake service, string productId, string file, string cert, long size) =>
            "<CheckForUpdatesResponse xmlns=\"urn:update-service\"><SoftwareUpdateBundle><Name>B</Name><SoftwareUpdate>" +
            "<ProductID>" + productId + "</ProductID><VersionID>2.0</VersionID><UpdateID>1</UpdateID><FriendlyName>" + productId + " 2.0</FriendlyName>" +
            "<Description>notes</Description><UpdateFile><FileName>" + file + "</FileName><FileSize>" + size + "</FileSize><DownloadLink><URI>" + service.Prefix + file +
            "</URI></DownloadLink><DownloadVerification><Signature>" + cert + "</Signature></DownloadVerification></UpdateFile></SoftwareUpdate></SoftwareUpdateBundle></CheckForUpdatesResponse>";

        [Fact]
        public void SelectedUpdatesAreDownloadedAndVerified_TamperedOneRefused_HistoryKept()
        {
            var (cert, key) = Signer();
            var (_, otherKey) = Signer();
            byte[] good = SignedArchive("a.exe", Encoding.ASCII.GetBytes("setup A"), key);
            byte[] tampered = SignedArchive("b.exe", Encoding.ASCII.GetBytes("setup B"), otherKey);
            using (var service = new UpdateServiceFake())
            {
                service.Answer = request => request.Contains("<ProductID>ProdA</ProductID>")
                    ? Offer(service, "ProdA", "a.zip", cert, good.Length) : Offer(service, "ProdB", "b.zip", cert, tampered.Length);
                new SAU_UpdateService { updateserviceuri = service.Prefix + "UpdateService" }.StoreMe();
                ClientManager.RefreshEnvironment();
                Plugin("ProdA");
                Plugin("ProdB");
                using (var pm = new PluginManager(Path.Combine(root, "PlugIns")))
                {
                    pm.ForceRefreshInventory();
                    BindingList<BindingProduct> rows = null;
                    Assert.Equal(2, pm.ProductInfo(ref rows));

                    var progress = new List<int>();
                    service.File = good;
                    string m = pm.updateManager.DownloadUpdate(rows.Single(r => r.ProductId == "ProdA"), false, progress.Add); Assert.True(m == "", m);
                    Assert.Equal(100, progress.Last());
                    string downloads = ClientManager.SAUEnvironment.download.directory;
                    Assert.Equal("setup A", File.ReadAllText(Path.Combine(downloads, "a.exe")));

                    service.File = tampered;
                    Assert.StartsWith("SecurityException", pm.updateManager.DownloadUpdate(rows.Single(r => r.ProductId == "ProdB"), false, null));
                    Assert.False(File.Exists(Path.Combine(downloads, "b.exe")));

                    pm.managedProducts.Remove("ProdB");
                    Assert.Contains("Could not find", pm.updateManager.DownloadUpdate(rows.Single(r => r.ProductId == "ProdB"), false, null));
                }
            }

            var history = new HistoryStorage();
            history.HistoryList.Add(new HistoryEntry("ProdA Suite", "ProdA 2.0", "2.0", true));
            history.HistoryList.Add(new HistoryEntry("ProdB Suite", "ProdB 2.0", "2.0", false));
            Assert.True(history.StoreMe());
            var reread = new HistoryStorage();
            Assert.Equal(new bool?[] { true, false }, reread.HistoryList.Select(h => h.DownloadComplete));
            Assert.Equal("ProdB Suite", reread.HistoryList[1].ProductName);
        }

        [Fact]
        public void BrokenHistoryFileLeavesTheListEmpty()
        {
            File.WriteAllText(SAU_Environment.GetAppStoragePath("History.xml"), "<not history");
            var history = new HistoryStorage();
            Assert.Empty(history.HistoryList);
            Assert.False(history.ReadMe());
        }
    }
}

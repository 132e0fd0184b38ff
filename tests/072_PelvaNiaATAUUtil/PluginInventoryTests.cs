using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Threading;
using Microsoft.CSharp;
using Sage.Ssdp.Security.Client.Tests;
using Xunit;

namespace PelvaNia.AT_AU.Util.Tests
{
    [Collection("storage")]
    public class PluginInventoryTests : IDisposable
    {
        private readonly string root = Path.Combine(Path.GetTempPath(), "sau" + Guid.NewGuid().ToString("N"));
        private readonly UpdateServiceFake service = new UpdateServiceFake();

        public PluginInventoryTests()
        {
            SAU_Environment.StorageFolder = Path.Combine(root, "storage");
            new SAU_UpdateService { updateserviceuri = service.Prefix + "UpdateService" }.StoreMe();
            ClientManager.RefreshEnvironment();
            SynchronizationContext.SetSynchronizationContext(new SynchronizationContext());
        }

        public void Dispose() { service.Dispose(); try { Directory.Delete(root, true); } catch { } }

        private string Plugin(string folder, string productId, bool sign)
        {
            string dir = Path.Combine(root, "PlugIns", folder);
            Directory.CreateDirectory(dir);
            string file = Path.Combine(dir, productId + ".dll");
            var options = new CompilerParameters { OutputAssembly = file };
            options.ReferencedAssemblies.Add("System.dll");
            if (sign)
            {
                string snk = Path.Combine(root, productId + ".snk");
                using (var rsa = new RSACryptoServiceProvider(1024)) File.WriteAllBytes(snk, rsa.ExportCspBlob(true));
                options.CompilerOptions = "/keyfile:\"" + snk + "\"";
            }
            string src = "namespace PelvaNia.AT_AU.Util { public interface IManagedProduct3 {} public class Attribute { public string Key {get;set;} public string Value {get;set;} } }" +
                "public class P : PelvaNia.AT_AU.Util.IManagedProduct3 { " +
                "public string ProductId => \"" + productId + "\"; public string VersionId => \"1.0\"; public string SerialNumber => \"S1\";" +
                "public string ClientId => \"C\"; public string Locale => \"en\"; public string DisplayName => \"" + productId + " Suite\";" +
                "public bool IsNotifyOnly => false; public bool IsInstalled => true; public string[] Executables => new[]{\"" + productId + ".exe\"};" +
                "public string CloseProduct() => \"closed\"; public string ProductLineName => \"Line\"; public long ExpiryGap => 30;" +
                "public PelvaNia.AT_AU.Util.Attribute[] Attributes => new[]{ new PelvaNia.AT_AU.Util.Attribute{Key=\"k\",Value=\"v\"} };" +
                "public string PreInstallActions() => \"pre\"; public string PostInstallActions() => \"post\";" +
                "public bool IsSubscription => false; public string InvoiceSearchParms => \"\"; public System.DateTime CurrentSubscriptionExpriy => System.DateTime.Today;" +
                "public string ProcessSubscription(System.DateTime d) => \"sub\"; }";
            CompilerResults r = new CSharpCodeProvider().CompileAssemblyFromSource(options, src);
            Assert.False(r.Errors.HasErrors, string.Join("\n", r.Errors.Cast<CompilerError>()));
            return file;
        }

        [Fact]
        public void TwoSignedPluginsAreInventoriedCheckedCachedAndReloaded_UnsignedOneRefused()
        {
            string answer = "<CheckForUpdatesResponse xmlns=\"urn:update-service\"><SoftwareUpdateBundle><Name>B</Name><SoftwareUpdate>" +
                "<ProductID>ProdA</ProductID><VersionID>2.0</VersionID><UpdateID>1</UpdateID><FriendlyName>Two</FriendlyName>" +
                "<Description>plain notes</Description><UpdateFile><FileName>a.zip</FileName><FileSize>10</FileSize></UpdateFile>" +
                "</SoftwareUpdate></SoftwareUpdateBundle></CheckForUpdatesResponse>";
            service.Answer = request => request.Contains("<ProductID>ProdA</ProductID>") ? answer : "<CheckForUpdatesResponse xmlns=\"urn:update-service\" />";
            Plugin("A", "ProdA", true);
            Plugin("B", "ProdB", true);
            Plugin("C", "ProdC", false);

            using (var pm = new PluginManager(Path.Combine(root, "PlugIns")))
            {
                pm.ForceRefreshInventory();
                Assert.Equal(new[] { "ProdA", "ProdB" }, pm.ManagedProducts.Select(p => p.ProductId).OrderBy(s => s));
                Assert.Equal("closed", pm.CloseProduct("ProdA", out string d) ? d : "failed: " + d);
                Assert.True(pm.GetManagedProduct("proda").IsUpdateAvailable);
                Assert.Equal("2.0", pm.GetManagedProduct("ProdA").FutureVersionId);
            }
            Assert.True(File.Exists(SAU_Environment.GetAppStoragePath("Updates.xml")));

            using (var reloaded = new PluginManager(Path.Combine(root, "PlugIns")))
            {
                Assert.True(reloaded.IsUpdateAvailable);
                Assert.Equal(2, reloaded.managedProducts.Count);
                Assert.Equal("k", reloaded.GetManagedProduct("ProdB").Attributes.Single().Key);
                BindingList<BindingProduct> rows = null;
                Assert.Equal(1, reloaded.ProductInfo(ref rows));
                Assert.Equal("Two", rows.Single().UpdateName);
            }
        }

        [Fact]
        public void ManagerMadeOffTheUiThreadRaisesItsEvents()
        {
            Directory.CreateDirectory(Path.Combine(root, "PlugIns"));
            int completed = 0;
            var worker = new Thread(() =>
            {
                using (var pm = new PluginManager(Path.Combine(root, "PlugIns")))
                {
                    pm.RefreshInventoryComplete += (s, e) => completed++;
                    pm.ForceRefreshInventory();
                }
            });
            worker.Start();
            Assert.True(worker.Join(60000));
            Assert.Equal(1, completed);
        }

        [Fact]
        public void FolderAddedDuringATimerRescanIsScannedAfterIt()
        {
            service.Answer = request => "<CheckForUpdatesResponse xmlns=\"urn:update-service\" />";
            Plugin("A", "ProdA", true);
            int inside = 0, overlapped = 0, completed = 0;
            var paused = new ManualResetEventSlim();
            var release = new ManualResetEventSlim();
            using (var pm = new PluginManager(Path.Combine(root, "PlugIns")))
            {
                pm.PluginStatus += (s, e) =>
                {
                    if (Interlocked.Increment(ref inside) > 1) Interlocked.Increment(ref overlapped);
                    paused.Set();
                    release.Wait(30000);
                    Interlocked.Decrement(ref inside);
                };
                pm.RefreshInventoryComplete += (s, e) => Interlocked.Increment(ref completed);
                Assert.True(pm.RefreshInventory());
                Assert.True(paused.Wait(60000));
                Directory.CreateDirectory(Path.Combine(root, "PlugIns", "D"));
                Thread.Sleep(3000);
                release.Set();
                Assert.True(SpinWait.SpinUntil(() => Volatile.Read(ref completed) >= 3, 60000));
                Assert.Equal(0, overlapped);
                Assert.Equal("ProdA", pm.GetManagedProduct("proda").ProductId);
            }
        }

        [Fact]
        public void RemovedPluginFolderReadsAsNoUpdates()
        {
            Directory.CreateDirectory(Path.Combine(root, "PlugIns"));
            using (var pm = new PluginManager(Path.Combine(root, "PlugIns")))
            {
                Directory.Delete(Path.Combine(root, "PlugIns"), true);
                Assert.False(pm.IsUpdateAvailable);
                Assert.Empty(pm.managedProducts);
            }
        }

        [Fact]
        public void UnsignedPluginIsNotLoaded()
        {
            string file = Plugin("C", "ProdC", false);
            var w = new Wrapper();
            Assert.Equal(Wrapper.LoadPluginResult.FailedAuthentication, w.LoadPlugin(file, out string description));
            Assert.Contains("not signed", description);
        }
    }

    [Collection("storage")]
    public class ProductOverridesTests : IDisposable
    {
        private readonly string root = Path.Combine(Path.GetTempPath(), "sau" + Guid.NewGuid().ToString("N"));
        public ProductOverridesTests() { SAU_Environment.StorageFolder = root; }
        public void Dispose() { try { Directory.Delete(root, true); } catch { } }

        [Fact]
        public void StoredCodesAreKeptUntilTheirDatePasses()
        {
            var po = new ProductOverrides(true);
            string future = DateTime.Today.AddDays(10).ToShortDateString() + "=AAA";
            po.AddProductOverride("ProdA", future, "Line", ManagedProductInfo.MnSState.Active, DateTime.Today.AddDays(100), "", "", "");
            po.AddProductOverride("ProdB", DateTime.Today.AddDays(-1).ToShortDateString() + "=BBB", "Line", ManagedProductInfo.MnSState.Active, DateTime.Today, "", "", "");
            po.AddProductOverride("ProdC", "NODATE", "Line", ManagedProductInfo.MnSState.Active, DateTime.Today, "", "", "");
            po.AddProductOverride("ProdD", "SPRING=DDD", "Line", ManagedProductInfo.MnSState.Active, DateTime.Today, "", "", "");
            Assert.True(po.StoreMe());

            var again = new ProductOverrides(true);
            Assert.Equal(future, again.GetProductOverride("proda"));
            Assert.Equal("", again.GetProductOverride("ProdB"));
            Assert.Equal("NODATE", again.GetProductOverride("ProdC"));
            Assert.Equal("SPRING=DDD", again.GetProductOverride("ProdD"));
        }

        [Fact]
        public void CodesOfExpiredProductsAreCleared()
        {
            var po = new ProductOverrides(true);
            po.AddProductOverride("ProdA", "X", "Line", ManagedProductInfo.MnSState.Expired, DateTime.Today.AddDays(-5), "", "", "");
            po.AddProductOverride("ProdB", "Y", "Line", ManagedProductInfo.MnSState.Active, DateTime.Today.AddDays(50), "", "", "");
            Assert.False(po.ProductOverrideCodesOK());
            Assert.Equal("", po.GetProductOverride("ProdA"));
            Assert.Equal("Y", po.GetProductOverride("ProdB"));
        }
    }
}

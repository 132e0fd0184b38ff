using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using NLog;
using Sage.Ssdp.Security.Client;
using Sage.Ssdp.Security.Client.Sdk;

namespace PelvaNia.AT_AU.Util
{
    /// <summary>
    /// Talks to the update service for the plug-in inventory: checks each product for updates,
    /// updates the client itself and ends the processes of a product before it is updated.
    /// </summary>
    public class ClientManager
    {
        private static readonly Logger logger = LogManager.GetCurrentClassLogger();
        private const string ConsoleProcessName = "PelvaNia.AT_AU.Console";

        public enum ECMUpdateMode { StockClient = 0, Service = 1 }

        /// <summary>Settings as last read; RefreshEnvironment reads them again.</summary>
        public static SAU_Environment SAUEnvironment { get; private set; } = new SAU_Environment(true);

        public PluginManager Pluginmanager { get; set; }

        public static void RefreshEnvironment()
        {
            SAUEnvironment = new SAU_Environment(true);
        }

        /// <summary>
        /// Asks the update service for the product's updates and copies the first one's details
        /// onto the product. Never returns null; a failed check gives an empty list.
        /// </summary>
        public List<SoftwareUpdate> CheckForUpdates(ref ManagedProductInfo mpi)
        {
            var result = new List<SoftwareUpdate>();
            if (mpi == null || string.IsNullOrEmpty(mpi.ProductId))
                return result;
            using (AutoUpdateClient client = CreateClient())
            {
                ISoftwareUpdate[] updates = client.CheckForUpdatesEx(ToAppInstall(mpi));
                if (updates != null)
                    foreach (ISoftwareUpdate isu in updates)
                        result.Add(new SoftwareUpdate(isu));
            }
            mpi.IsUpdateAvailable = result.Count > 0;
            if (mpi.IsUpdateAvailable)
            {
                SoftwareUpdate su = result[0];
                mpi.UpdateTypeId = su.UpdateTypeId;
                mpi.FutureVersionId = su.VersionId;
                mpi.FileName = su.FileName;
                mpi.FileLength = su.FileLength;
                mpi.LaunchParms = su.LaunchParms;
                mpi.Description = su.Description;
                if (!string.IsNullOrEmpty(su.linkBusCare_Override)) mpi.linkBusCare = su.linkBusCare_Override;
                if (!string.IsNullOrEmpty(su.linkProdDetail_Override)) mpi.linkProdDetail = su.linkProdDetail_Override;
                if (!string.IsNullOrEmpty(su.linkChat_Override)) mpi.linkChat = su.linkChat_Override;
                if (!string.IsNullOrEmpty(su.linkInvoice_Override)) mpi.linkInvoice = su.linkInvoice_Override;
            }
            logger.Debug("CheckForUpdates: {0} update(s) for {1}", result.Count, mpi.ProductId);
            return result;
        }

        /// <summary>
        /// Updates the client itself, the product SAU_Product.txt describes: downloads its update,
        /// verifies the signed archive and starts the unpacked installer. True when an installer
        /// was started, so the caller ends.
        /// </summary>
        public bool UpdateSelf(int mode)
        {
            PluginManager pm = Pluginmanager ?? new PluginManager("");
            ManagedProductInfo self = pm.UpdatePluginInfoCacheFromProductsFile(pm.PluginFolder);
            if (self == null || string.IsNullOrEmpty(self.ProductId))
                return false;
            using (AutoUpdateClient client = CreateClient())
            {
                ISoftwareUpdate[] updates = client.CheckForUpdatesEx(ToAppInstall(self));
                if (updates == null || updates.Length == 0)
                    return false;
                ISoftwareUpdate update = updates[0];
                bool downloaded = false;
                client.DownloadCompleted += (int id, ISoftwareUpdate u, bool success, string message) => downloaded = success;
                client.DownloadUpdate(update);
                if (!downloaded)
                    return false;
                string error = client.VerifyAndUnpack(update, update.FileName);
                if (!string.IsNullOrEmpty(error))
                {
                    logger.Error("UpdateSelf: {0}", error);
                    return false;
                }
                SoftwareUpdate su = new SoftwareUpdate(update);
                string installer = Path.Combine(client.DownloadDir.TrimEnd('\\'), Path.GetFileNameWithoutExtension(update.FileName) + ".exe");
                if (!File.Exists(installer))
                    return false;
                Process.Start(installer, su.LaunchParms ?? string.Empty);
                return mode == (int)ECMUpdateMode.StockClient;
            }
        }

        /// <summary>
        /// Downloads the update a grid row names into the download folder, reporting progress 0 to
        /// 100, then verifies the signed archive and unpacks it. With install, the product is closed,
        /// its pre-install actions run, the unpacked installer runs to its end, then its post-install
        /// actions. Returns an empty string on success, otherwise what went wrong.
        /// </summary>
        public string DownloadUpdate(BindingProduct bp, bool install, Action<int> progress)
        {
            PluginManager pm = Pluginmanager ?? new PluginManager("");
            ManagedProductInfo mpi = pm.GetManagedProduct(bp.ProductId);
            if (mpi == null)
                return "Could not find plug-in to support requested product.";
            using (AutoUpdateClient client = CreateClient())
            {
                ISoftwareUpdate update = Array.Find(client.CheckForUpdatesEx(ToAppInstall(mpi)) ?? new ISoftwareUpdate[0],
                    u => u.VersionId == bp.NewVersion && u.FileName == bp.FileName);
                if (update == null)
                    return "The update is no longer offered.";
                bool downloaded = false;
                string message = string.Empty;
                client.ProgressUpdated += (int id, ISoftwareUpdate u, int percent, int bytes, ref bool cancel) => progress?.Invoke(percent);
                client.DownloadCompleted += (int id, ISoftwareUpdate u, bool success, string text) => { downloaded = success; message = text; };
                client.DownloadUpdate(update);
                if (!downloaded)
                    return string.IsNullOrEmpty(message) ? "Download failed." : message;
                message = client.VerifyAndUnpack(update, update.FileName);
                if (!string.IsNullOrEmpty(message) || !install)
                    return message;
                string installer = Path.Combine(client.DownloadDir.TrimEnd('\\'), Path.GetFileNameWithoutExtension(update.FileName) + ".exe");
                if (!File.Exists(installer))
                    return "No installer was found in " + update.FileName + ".";
                string description;
                pm.CloseProduct(bp.ProductId, out description);
                CleanUpRunningProcesses(bp.ProductId, mpi.Executables);
                if (!pm.PreInstallActions(bp.ProductId, out description))
                    return description;
                using (Process setup = Process.Start(installer, new SoftwareUpdate(update).LaunchParms ?? string.Empty))
                    setup.WaitForExit();
                return pm.PostInstallActions(bp.ProductId, out description) ? string.Empty : description;
            }
        }

        /// <summary>Ends every other running console.</summary>
        public static void ShutDownConsole()
        {
            int self = Process.GetCurrentProcess().Id;
            foreach (Process p in Process.GetProcessesByName(ConsoleProcessName))
                if (p.Id != self)
                    p.Kill();
        }

        /// <summary>Ends the running processes of a product's executables.</summary>
        public void CleanUpRunningProcesses(string productId, string[] executables)
        {
            if (executables == null)
                return;
            foreach (string exe in executables)
            {
                foreach (Process p in Process.GetProcessesByName(Path.GetFileNameWithoutExtension(exe)))
                {
                    logger.Debug("CleanUpRunningProcesses: {0} ends {1}", productId, p.ProcessName);
                    try { p.Kill(); } catch (Exception e) { MyOutput.LogException(e, ReflectionUtil.get_current_method_name()); }
                }
            }
        }

        private static AutoUpdateClient CreateClient()
        {
            SAU_Environment env = SAUEnvironment;
            AutoUpdateClient client = new AutoUpdateClient();
            client.UpdateServiceUri = new SAU_UpdateService(true).updateserviceuri;
            client.CheckTimeout = env.timeout.Check;
            client.ConnectTimeout = env.timeout.Connect;
            client.DownloadActivityTimeout = env.timeout.Download;
            client.DownloadDir = env.download.directory;
            client.UseProxy = env.proxy.use;
            client.UseDefaultProxy = env.proxy.usedefault;
            client.UseDefaultProxyCredentials = env.proxy.usedefaultcredentials;
            client.ProxyAddress = env.proxy.address;
            client.ProxyCredentialDomain = env.proxy.domain;
            client.ProxyCredentialUsername = env.proxy.credentials.User;
            client.ProxyCredentialPassword = env.proxy.credentials.Password;
            return client;
        }

        private static IApplicationInstall ToAppInstall(ManagedProductInfo mpi)
        {
            var attrs = new List<IAttribute>();
            foreach (Attribute a in mpi.Attributes)
                attrs.Add(new Sage.Ssdp.Security.Client.Attribute { Key = a.Key, Value = a.Value });
            return new AppInstall
            {
                ProductId = mpi.ProductId,
                VersionId = mpi.VersionId,
                ClientId = mpi.ClientId,
                Locale = mpi.Locale,
                SerialNumber = mpi.SerialNumber,
                Attributes = attrs.ToArray()
            };
        }
    }

    /// <summary>One row of the available-updates grid: a product with one of its updates.</summary>
    public class BindingProduct
    {
        public BindingProduct(ManagedProductInfo mpi, SoftwareUpdate su, SAU_Download.dnActions action, string overrideCode)
        {
            ProductId = mpi.ProductId;
            ProductName = mpi.DisplayName;
            ProductLineName = mpi.ProductLineName;
            CurrentVersion = mpi.VersionId;
            NewVersion = su.VersionId;
            UpdateName = su.FriendlyName;
            UpdateTypeId = su.UpdateTypeId;
            Description = su.Description;
            ReleaseDate = su.ReleaseDate;
            FileName = su.FileName;
            FileLength = su.FileLength;
            DownloadAction = action;
            OverrideCode = overrideCode;
            ExpiryStatus = mpi.ExpiryStatus;
            ExpiryDate = PopulateExpiryDate(mpi.ExpiryStatus, mpi.ExpiryDate);
            UpdateLink = string.IsNullOrEmpty(su.linkProdDetail_Override) ? mpi.linkProdDetail : su.linkProdDetail_Override;
        }

        public string ProductId { get; set; }
        public string ProductName { get; set; }
        public string ProductLineName { get; set; }
        public string CurrentVersion { get; set; }
        public string NewVersion { get; set; }
        public string UpdateName { get; set; }
        public string UpdateTypeId { get; set; }
        public string Description { get; set; }
        public string ReleaseDate { get; set; }
        public string FileName { get; set; }
        public long FileLength { get; set; }
        public SAU_Download.dnActions DownloadAction { get; set; }
        public string OverrideCode { get; set; }
        public ManagedProductInfo.MnSState ExpiryStatus { get; set; }
        public string ExpiryDate { get; set; }
        public string UpdateLink { get; set; }

        /// <summary>The expiry as shown: empty where maintenance does not apply or no date is known.</summary>
        public static string PopulateExpiryDate(ManagedProductInfo.MnSState expirystatus, DateTime expirydate)
        {
            if (expirystatus == ManagedProductInfo.MnSState.NotApplicable || expirydate.ToOADate() <= 0)
                return string.Empty;
            return expirydate.ToShortDateString();
        }
    }
}

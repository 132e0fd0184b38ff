/*
 * Keeps an inventory of products, each described by a plugin DLL in a subfolder of a plugin folder
 * or by a SAU_Product.txt file in that folder, and saves the inventory as XML in application
 * storage. Each plugin is loaded into a new AppDomain through a Wrapper instance and queried, and
 * then the domain is unloaded. Product actions such as close, pre-install, post-install and
 * subscription processing follow the same pattern. RefreshInventory starts a one-shot timer whose
 * callback sets up a FileSystemWatcher once and then either reloads the stored inventory or
 * rebuilds it; later watcher events remove, reload or rebuild entries. inventoryLock guards the
 * shared dictionary during rebuilds, storage and watcher changes, and every event is raised
 * through the SynchronizationContext captured when the manager was created.
 */
namespace PelvaNia.AT_AU.Util
{
    using NLog;
    using PelvaNia.AT_AU.Util;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.IO;
    using System.Reflection;
    using System.Text;
    using System.Threading;
    using System.Xml.Serialization;

    /// <summary>
    /// Implements IDisposable so that the folder watcher can be released; the finalizer only marks
    /// the instance as disposed.
    /// </summary>
    public class PluginManager : IDisposable
    {
        #region private declarations 
        /// <summary>
        /// Name of the XML file that StoreMe writes and ReadMe reads;
        /// SAU_Environment.GetAppStoragePath turns it into a full path, and both methods use that
        /// same path.
        /// </summary>
        private const string FILENAME = "Updates.xml";
        /// <summary>
        /// Due time in milliseconds for the one-shot startup timer; at zero the callback is queued
        /// to a pool thread as soon as the timer is created.
        /// </summary>
        private const int StartupDelay = 0;
        private static readonly Logger logger = LogManager.GetCurrentClassLogger();
        /// <summary>
        /// Non-null from RefreshInventory until the callback disposes it. IsBusy reports this, and
        /// it also keeps RefreshInventory from queuing a second timer.
        /// </summary>
        private Timer startupTimer;
        /// <summary>
        /// Created once by Initialize and released by DisposeFolderWatcher; its events call
        /// PluginChanged on pool threads.
        /// </summary>
        private FileSystemWatcher folderWatcher;
        /// <summary>
        /// Makes Dispose(bool) run its cleanup only once, whether it is reached from Dispose or
        /// from the finalizer.
        /// </summary>
        private bool disposed;
        /// <summary>
        /// Holds the result of Initialize; while it is false, each timer callback calls Initialize
        /// again.
        /// </summary>
        private bool initialized;
        /// <summary>
        /// True while UpdateManagedProducts rebuilds the inventory. While it is set, both cache
        /// loaders raise no ProductUpdated, so a rebuild signals completion with
        /// RefreshInventoryComplete instead of one event per product.
        /// </summary>
        private bool inventoryInProcess;
        /// <summary>
        /// Held while the inventory is rebuilt, read from storage, saved, or changed by a watcher
        /// event, which run on pool threads and would otherwise change the dictionary together.
        /// </summary>
        private readonly object inventoryLock = new object();
        /// <summary>
        /// Captured by the constructor and used by every Send that raises an event from this class.
        /// </summary>
        private readonly SynchronizationContext creationContext;
        /// <summary>
        /// Time of the last stored rebuild. StoreMe sets it after a rebuild and ReadMe restores it
        /// from the file; GetLastUpdate returns it.
        /// </summary>
        public DateTime dtmLastUpdate = new DateTime();
        /// <summary>
        /// Set by UpdateManagedProducts once a scan ends, so that the next StoreMe writes the scan
        /// duration and a fresh timestamp. StoreMe then clears it, so stores made after a removal
        /// write neither value.
        /// </summary>
        private bool bUpdateDuration;
        /// <summary>
        /// Length of the last scan in milliseconds, measured by UpdateManagedProducts and restored
        /// by ReadMe.
        /// </summary>
        public int tsUpdateDuration;
        #endregion

        #region managed and private variables 

        /// <summary>
        /// Gets the ClientManager instance associated with this plugin manager.
        /// </summary>
        /// <value>The ClientManager instance associated with this plugin manager.</value>
        /// <remarks>
        /// Update Manager is set in the constructor for the plugin mananger. done this 
        /// way to avoid thread problems.
        /// </remarks>
        public ClientManager updateManager
        {
            get
            {
                return updateManagerProperty;
            }
        }
        /// <summary>
        /// Created together with the manager; the constructor gives it a back-reference, and both
        /// cache loaders call its CheckForUpdates to fill each product's update list.
        /// </summary>
        private ClientManager updateManagerProperty = new ClientManager();

        #region public propertys 
        /// <summary>
        /// Number of updates availability
        /// </summary>
        private int _AvailUpdates;
        /// <summary>
        /// Row count from the last ProductInfo call; it stays zero until ProductInfo runs.
        /// </summary>
        public int availUpdates
        { get { return _AvailUpdates; } }
        #endregion

        #region public Dictionary
        /// <summary>
        /// Gets associated managed products.
        /// </summary>
        /// <value>The plugin information keyed by product id.</value>
        public readonly Dictionary<string, PluginInfo> managedProducts =
            new Dictionary<string, PluginInfo>(
                StringComparer.InvariantCultureIgnoreCase);
        #endregion

        #endregion

        #region public event delegation
        /// <summary>
        /// Occurs when a managed product has been updated.
        /// </summary>
        /// <remarks>This event is invoked during the creator's thread.</remarks>
        public event EventHandler<ManagedProductInfoEventArgs> ProductUpdated;
        /// <summary>
        /// Raised through creationContext after RemovePluginFromManagedProducts drops a product;
        /// the argument carries a new ManagedProductInfo that holds only the ProductId.
        /// </summary>
        public event EventHandler<ManagedProductInfoEventArgs> ProductRemoved;
        /// <summary>
        /// Raised at the end of UpdateManagedProducts and again at the end of each timer callback,
        /// so a callback that rebuilds raises it twice.
        /// </summary>
        public event EventHandler RefreshInventoryComplete;
        /// <summary>
        /// Carries per-file messages from UpdatePluginInfoCache: a load success, failed
        /// authentication or activation text, or an exception message.
        /// </summary>
        public event EventHandler<PluginStatusEventArgs> PluginStatus;
        #endregion

        #region public functions
        /// <summary>
        /// Maps the product to its plugin path, loads the plugin in a new AppDomain through
        /// Wrapper, and calls the plugin's CloseProduct. Returns true only when the load succeeded
        /// and the call returned a non-empty string, which becomes description. A failed load
        /// leaves LoadPlugin's message in description, and an exception gives "Failed to close
        /// product: " followed by its message.
        /// </summary>
        public bool CloseProduct(string productId, out string description)
        {
            // Checked before the lookup because a null key would make the dictionary's ContainsKey
            // throw ArgumentNullException.
            if (string.IsNullOrEmpty(productId))
            {
                description = "Invalid productId.";
                return false;
            }

            // Stays false on every path except a plugin call that returns non-empty text.
            bool returnResult = false;


            string pluginFile;
            if (ConvertProductNameToPlugin(productId, out pluginFile))
            {
                /* 
                 * Plug-in's are loaded into their own AppDomain (which is CLR terminology for an address space).
                 * The problem is that GC.Collect() isn't guaranteeed to remove the DLL from memory 100 percent of the time,
                 * so they can't be loaded back into the existing AppDomain.
                 * 
                 * https://stackoverflow.com/questions/3956842/c-sharp-unloading-dll-back-to-appdomain
                 */

                AppDomain currentDomain = null;
                try
                {
                    // The name comes from a new Guid, so each call gets its own domain; the
                    // finally block unloads it, and the plugin DLL loaded inside goes with it.
                    currentDomain = AppDomain.CreateDomain("Sandbox" + Guid.NewGuid().ToString());
                    string version = Assembly.GetExecutingAssembly().GetName().Version.ToString();
                    // The array is empty when the assembly has no strong name.
                    byte[] publicKeyToken = Assembly.GetExecutingAssembly().GetName().GetPublicKeyToken();

                    // Each token byte becomes two lowercase hex digits, so an 8-byte token gives a
                    // 16-character string.
                    StringBuilder sb = new System.Text.StringBuilder(publicKeyToken.Length);
                    for (int i = 0; i < publicKeyToken.Length; i++)
                    {
                        sb.Append(publicKeyToken[i].ToString("x2"));
                    }

                    StringBuilder sbHandle = new StringBuilder();
                    sbHandle.Append("PelvaNia.AT_AU.Util");
                    // With a token, the full display name "PelvaNia.AT_AU.Util, Version=...,
                    // Culture=neutral, PublicKeytoken=..." is built from the running assembly's
                    // values. Without a token, only the simple name is passed to
                    // CreateInstanceAndUnwrap.
                    if (sb.Length > 0)
                    {
                        sbHandle.Append(", Version=" + version);
                        sbHandle.Append(", Culture=neutral");
                        sbHandle.Append(", PublicKeytoken=" + sb);
                    }

                    // Creates the Wrapper inside the sandbox domain, so that LoadPlugin and the
                    // product call below run in that domain and not in the caller's.
                    Wrapper wrapper = (Wrapper)currentDomain.CreateInstanceAndUnwrap(
                        sbHandle.ToString(), "PelvaNia.AT_AU.Util.Wrapper");

                    // description now holds LoadPlugin's message; it is replaced only when the
                    // load succeeds.
                    if (wrapper.LoadPlugin(pluginFile, out description) == Wrapper.LoadPluginResult.Success)
                    {
                        description = wrapper.CloseProduct();
                        returnResult = !string.IsNullOrEmpty(description);
                    }
                }
                catch (Exception ex)
                {
                    description = "Failed to close product: " + ex.Message;
                }
                finally
                {
                    // Null only when CreateDomain itself threw; otherwise the domain is unloaded
                    // on every path, including after an exception.
                    if (currentDomain != null)
                        AppDomain.Unload(currentDomain);
                }
            }
            else
            {
                // Reached when the product is not in the inventory or its plugin path can't be
                // built.
                description = "Could not find plug-in to support requested product.";
            }

            return returnResult;
        }

        /// <summary>
        /// Performs cleaning up of product in cleanProduct directory.
        /// </summary>
        /// <param name="productId">Id of product.</param>
        /// <param name="description">Output describing the result.</param>
        /// <returns>Returns <code>true</code> if the operation is successful, otherwise it returns <code>false</code>.</returns>
        public bool PreInstallActions(string productId, out string description)
        {
            if (string.IsNullOrEmpty(productId))
            {
                description = "Invalid productId.";
                return false;
            }

            bool returnResult = false;


            string pluginFile;
            // Runs the same sandbox sequence as CloseProduct; only the Wrapper call and the
            // failure prefix in description differ.
            if (ConvertProductNameToPlugin(productId, out pluginFile))
            {
                /* 
                 * Plug-in's are loaded into their own AppDomain (which is CLR terminology for an address space).
                 * The problem is that GC.Collect() isn't guaranteeed to remove the DLL from memory 100 percent of the time,
                 * so they can't be loaded back into the existing AppDomain.
                 * 
                 * https://stackoverflow.com/questions/3956842/c-sharp-unloading-dll-back-to-appdomain
                 */

                AppDomain currentDomain = null;
                try
                {
                    currentDomain = AppDomain.CreateDomain("Sandbox" + Guid.NewGuid().ToString());
                    string version = Assembly.GetExecutingAssembly().GetName().Version.ToString();
                    byte[] publicKeyToken = Assembly.GetExecutingAssembly().GetName().GetPublicKeyToken();

                    StringBuilder sb = new System.Text.StringBuilder(publicKeyToken.Length);
                    for (int i = 0; i < publicKeyToken.Length; i++)
                    {
                        sb.Append(publicKeyToken[i].ToString("x2"));
                    }

                    StringBuilder sbHandle = new StringBuilder();
                    sbHandle.Append("PelvaNia.AT_AU.Util");
                    if (sb.Length > 0)
                    {
                        sbHandle.Append(", Version=" + version);
                        sbHandle.Append(", Culture=neutral");
                        sbHandle.Append(", PublicKeytoken=" + sb);
                    }

                    Wrapper wrapper = (Wrapper)currentDomain.CreateInstanceAndUnwrap(
                        sbHandle.ToString(), "PelvaNia.AT_AU.Util.Wrapper");

                    if (wrapper.LoadPlugin(pluginFile, out description) == Wrapper.LoadPluginResult.Success)
                    {
                        // As in CloseProduct, a non-empty string from the plugin counts as success
                        // and is returned as description.
                        description = wrapper.PreInstallActions();
                        returnResult = !string.IsNullOrEmpty(description);
                    }
                }
                catch (Exception ex)
                {
                    description = "Failed to perform PreInstallAction: " + ex.Message;
                }
                finally
                {
                    if (currentDomain != null)
                        AppDomain.Unload(currentDomain);
                }
            }
            else
            {
                description = "Could not find plug-in to support requested product.";
            }

            return returnResult;
        }

        /// <summary>
        /// Performs cleaning up of product in postInstallProduct directory.
        /// </summary>
        /// <param name="productId">Id of product.</param>
        /// <param name="description">Output describing the result.</param>
        /// <returns>Returns <code>true</code> if the operation is successful, otherwise it returns <code>false</code>.</returns>
        public bool PostInstallActions(string productId, out string description)
        {
            if (string.IsNullOrEmpty(productId))
            {
                description = "Invalid productId.";
                return false;
            }

            bool returnResult = false;


            string pluginFile;
            // Runs the same sandbox sequence as CloseProduct, calling the plugin's
            // PostInstallActions instead.
            if (ConvertProductNameToPlugin(productId, out pluginFile))
            {
                /* 
                 * Plug-in's are loaded into their own AppDomain (which is CLR terminology for an address space).
                 * The problem is that GC.Collect() isn't guaranteeed to remove the DLL from memory 100 percent of the time,
                 * so they can't be loaded back into the existing AppDomain.
                 * 
                 * https://stackoverflow.com/questions/3956842/c-sharp-unloading-dll-back-to-appdomain
                 */

                AppDomain currentDomain = null;
                try
                {
                    currentDomain = AppDomain.CreateDomain("Sandbox" + Guid.NewGuid().ToString());
                    string version = Assembly.GetExecutingAssembly().GetName().Version.ToString();
                    byte[] publicKeyToken = Assembly.GetExecutingAssembly().GetName().GetPublicKeyToken();

                    StringBuilder sb = new System.Text.StringBuilder(publicKeyToken.Length);
                    for (int i = 0; i < publicKeyToken.Length; i++)
                    {
                        sb.Append(publicKeyToken[i].ToString("x2"));
                    }

                    StringBuilder sbHandle = new StringBuilder();
                    sbHandle.Append("PelvaNia.AT_AU.Util");
                    if (sb.Length > 0)
                    {
                        sbHandle.Append(", Version=" + version);
                        sbHandle.Append(", Culture=neutral");
                        sbHandle.Append(", PublicKeytoken=" + sb);
                    }

                    Wrapper wrapper = (Wrapper)currentDomain.CreateInstanceAndUnwrap(
                        sbHandle.ToString(), "PelvaNia.AT_AU.Util.Wrapper");

                    if (wrapper.LoadPlugin(pluginFile, out description) == Wrapper.LoadPluginResult.Success)
                    {
                        // As in CloseProduct, a non-empty string from the plugin counts as success
                        // and is returned as description.
                        description = wrapper.PostInstallActions();
                        returnResult = !string.IsNullOrEmpty(description);
                    }
                }
                catch (Exception ex)
                {
                    description = "Failed to perform PostInstallActions: " + ex.Message;
                }
                finally
                {
                    if (currentDomain != null)
                        AppDomain.Unload(currentDomain);
                }
            }
            else
            {
                description = "Could not find plug-in to support requested product.";
            }

            return returnResult;
        }

        /// <summary>
        /// Called directly, and also from the worker threads that UpdateSubscription starts. It
        /// validates the id and the date, then runs the plugin's ProcessSubscription in a sandbox
        /// domain, as CloseProduct does.
        /// </summary>
        public bool ProcessSubscription(string productId, DateTime expirydate, out string description)
        {
            MyOutput.LogBegin(ReflectionUtil.get_current_method_name(), string.Empty);

            if (string.IsNullOrEmpty(productId))
            {
                description = "Invalid productId.";
                return false;
            }
            // Dates before today are rejected. Today itself passes because CompareTo returns 0;
            // for example, yesterday's date returns "Invalid Date." and a date a week ahead
            // continues.
            if (expirydate.CompareTo(DateTime.Today) < 0)
            {
                description = "Invalid Date.";
                return false;
            }

            bool returnResult = false;


            string pluginFile;
            if (ConvertProductNameToPlugin(productId, out pluginFile))
            {
                /* 
                 * Plug-in's are loaded into their own AppDomain (which is CLR terminology for an address space).
                 * The problem is that GC.Collect() isn't guaranteeed to remove the DLL from memory 100 percent of the time,
                 * so they can't be loaded back into the existing AppDomain.
                 * 
                 * https://stackoverflow.com/questions/3956842/c-sharp-unloading-dll-back-to-appdomain
                 */

                AppDomain currentDomain = null;
                try
                {
                    currentDomain = AppDomain.CreateDomain("Sandbox" + Guid.NewGuid().ToString());
                    string version = Assembly.GetExecutingAssembly().GetName().Version.ToString();
                    byte[] publicKeyToken = Assembly.GetExecutingAssembly().GetName().GetPublicKeyToken();

                    StringBuilder sb = new System.Text.StringBuilder(publicKeyToken.Length);
                    for (int i = 0; i < publicKeyToken.Length; i++)
                    {
                        sb.Append(publicKeyToken[i].ToString("x2"));
                    }

                    StringBuilder sbHandle = new StringBuilder();
                    sbHandle.Append("PelvaNia.AT_AU.Util");
                    if (sb.Length > 0)
                    {
                        sbHandle.Append(", Version=" + version);
                        sbHandle.Append(", Culture=neutral");
                        sbHandle.Append(", PublicKeytoken=" + sb);
                    }

                    Wrapper wrapper = (Wrapper)currentDomain.CreateInstanceAndUnwrap(
                        sbHandle.ToString(), "PelvaNia.AT_AU.Util.Wrapper");

                    if (wrapper.LoadPlugin(pluginFile, out description) == Wrapper.LoadPluginResult.Success)
                    {
                        // The expiry date is passed on to the plugin; success again means
                        // non-empty returned text.
                        description = wrapper.ProcessSubscription(expirydate);
                        returnResult = !string.IsNullOrEmpty(description);
                    }
                }
                catch (Exception ex)
                {
                    description = "Failed to perform ProcessSubscription actions: " + ex.Message;
                }
                finally
                {
                    if (currentDomain != null)
                        AppDomain.Unload(currentDomain);
                }
            }
            else
            {
                description = "Could not find plug-in to support requested product.";
            }

            MyOutput.LogEnd(ReflectionUtil.get_current_method_name(), string.Empty);
            return returnResult;
        }

        #endregion
        #region Constructor and Destructor
        /// <summary>
        /// Default Constructor
        /// </summary>
        /// <param name="pluginFolder"></param>
        public PluginManager(string pluginFolder = "")
        {
            // Gives the ClientManager a back-reference to this manager before anything else uses
            // it.
            this.updateManagerProperty.Pluginmanager = this;

            // An empty or missing folder falls back to a PlugIns subfolder of the current working
            // directory; Initialize creates that folder if it is absent.
            if (String.IsNullOrEmpty(pluginFolder) || !Directory.Exists(pluginFolder))
            {
                pluginFolder = Path.Combine(Directory.GetCurrentDirectory(), "PlugIns");
            }
            // No scan starts here; RefreshInventory or ForceRefreshInventory must be called to
            // fill the inventory.
            this.PluginFolder = pluginFolder;

            logger.Warn("PluginManager: Plugin Folder located at {0}", pluginFolder);

            // Every event goes through Send on this context, so handlers run on the thread that
            // constructed the manager; without a context they run on the raising thread.
            this.creationContext = SynchronizationContext.Current ?? new SynchronizationContext();
        }

        /// <summary>
        /// Passes false, so the watcher is not touched from the finalizer thread; only the disposed
        /// flag is set.
        /// </summary>
        ~PluginManager()
        {
            this.Dispose(false);
        }
        #endregion

        #region public IsBusy
        public bool IsBusy
        {
            // True from RefreshInventory until the callback disposes the timer. That happens
            // before the scan, so IsBusy turns false while the scan may still be running.
            get { return (this.startupTimer != null); }
        }
        #endregion

        #region private FolderPath
        /// <summary>
        /// Current Folder path of the Active client
        /// </summary>
        public string PluginFolder { get; set; }
        #endregion

        #region managed products

        /// <summary>
        /// Associated managed products currently loaded.
        /// </summary>       
        public IEnumerable<ManagedProductInfo> ManagedProducts
        {
            // Yields lazily, so the dictionary is read while the caller enumerates, not when the
            // property is read.
            get
            { foreach (var pluginInfo in this.managedProducts.Values)
                    yield return pluginInfo.ManagedProductInfo;    
            }
        }
        #endregion

        #region public functions
        #region public ProductInfo
        /// <summary>
        /// Get a list of current product info from the client
        /// </summary>
        /// <param name="bCalledFromService">Flag is output as current product info requestion is coming from a service</param>
        /// <returns>List of productes info and pertinent data used for databinding</returns>
        ///
        public int ProductInfo(ref BindingList<BindingProduct> bp, bool bCalledFromService = false)
        {
            // A null list is replaced and an existing one is cleared, so the caller gets one row
            // for each available update of each product and nothing left over from earlier calls.
            if (bp == null)
            { bp = new BindingList<BindingProduct>();}else{bp.Clear();}

            ProductActions pa = null;
            // GlobalOverride is used for every row unless the call comes from the service; in that
            // case each product's stored action is looked up.
            SAU_Download.dnActions dnAction = SAU_Download.dnActions.GlobalOverride;
            ProductOverrides po = null;
            string overrideCode = string.Empty;

            // The count is rebuilt from zero. For example, products with three updates and none
            // give three rows, return 3 and leave availUpdates at 3; an empty inventory gives 0.
            _AvailUpdates = 0;

            foreach (var pluginInfo in this.managedProducts.Values)
            {
                if (bCalledFromService)
                {
                    // ProductActions and ProductOverrides are created on first use and reused for
                    // the rest of the loop, so each store is read once per call.
                    if (pa == null)
                    { pa = new ProductActions(true); }
                    dnAction = pa.GetProductAction(pluginInfo.ManagedProductInfo.ProductId);
                }
                if (po == null)
                { po = new ProductOverrides(true); }

                overrideCode = po.GetProductOverride(pluginInfo.ManagedProductInfo.ProductId);

                foreach (SoftwareUpdate softwareUpdate in pluginInfo.SoftwareUpdates)
                {
                    bp.Add(new BindingProduct(pluginInfo.ManagedProductInfo, softwareUpdate, dnAction, overrideCode));
                    _AvailUpdates++;
                }
            }

            return _AvailUpdates;

        }
        #endregion


        #region public IsUpdateAvailable
        /// <summary>
        /// Function to check if any new updates are available.
        /// </summary>
        /// <returns>Return true if updates are available</returns>
        public bool IsUpdateAvailable
        {
            // ReadMe adds to the dictionary without clearing it, so an entry already in memory
            // keeps its values over the stored one. A rebuild happens only when the stored file is
            // missing or can't be read.
            get
            {
                // Try and read the product/updates from previous invocation, refresh if fails.
                if (!this.ReadMe())
                    this.UpdateManagedProducts();

                // Returns true at the first update found; with no products, or with no updates on
                // any product, the result is false.
                foreach (var pluginInfo in this.managedProducts.Values)
                    foreach (SoftwareUpdate softwareUpdate in pluginInfo.SoftwareUpdates)
                        return true;
                
                return false;
            }
        }
        #endregion

        #region public GetLastUpdate
        /// <summary>
        /// What was the date of the last update
        /// </summary>
        public DateTime GetLastUpdate
        {
            get
            {
                // Reading this property also loads the stored products into the inventory, because
                // ReadMe adds them to managedProducts.
                if (this.ReadMe())
                    return dtmLastUpdate;

                return new DateTime(1900, 1, 2); // Arbitrary date to display 'Invalid'
            }
        }
        #endregion

        #region public CountInvoicesAvailable
        public int CountInvoicesAvailable
        {
            get
            {
                int count = 0;
                if (this.managedProducts != null)
                {
                    // An empty inventory triggers a full rebuild on the calling thread first; that
                    // rebuild also saves storage and raises RefreshInventoryComplete.
                    if (this.managedProducts.Count < 1)
                        this.UpdateManagedProducts();

                    // Counts products, not links: one for each product with a non-empty
                    // linkInvoice.
                    foreach (var pluginInfo in this.managedProducts.Values)
                    {
                        if (!string.IsNullOrEmpty(pluginInfo.ManagedProductInfo.linkInvoice))
                            count++;
                    }
                }
                return count;
            }
        }
        #endregion

        #region public LaunchInvoices
        public void LaunchInvoices()
        {
            if (this.managedProducts != null)
            {
                if (this.managedProducts.Count < 1)
                    this.UpdateManagedProducts();

                foreach (var pluginInfo in this.managedProducts.Values)
                {
                    if (!string.IsNullOrEmpty(pluginInfo.ManagedProductInfo.linkInvoice))
                        Process.Start(pluginInfo.ManagedProductInfo.linkInvoice);
                }
            }
        }
        #endregion

        #region public Dispose
        public void Dispose()
        {
            this.Dispose(true);
            // Keeps the finalizer from running once Dispose has already cleaned up.
            GC.SuppressFinalize(this);
        }
        #endregion

        #region public RefreshInventory
        /// <summary>
        /// Refresh plugins from the specified plugin folder.
        /// </summary>
        /// <returns>True if a refresh was requested</returns>
        /// <remarks>Scans the plugin folder.</remarks>
        public bool RefreshInventory()
        {
            // Returns false while a scan is still pending. The callback clears the timer before it
            // scans, so a call made during the scan starts a second one, which waits for it.
            bool requested = false;
            if (this.startupTimer == null)
            {
                // Start the scan after StartupDelay; no new timer is created while one is pending.
                this.startupTimer = new Timer(this.StartupTimerCallback, this.PluginFolder, StartupDelay, Timeout.Infinite);
                requested = true;
            }
            // True only when this call created the timer.
            return requested;
        }

        #endregion

        /// <summary>
        /// Returns the ManagedProductInfo associated with the given product name.
        /// </summary>
        /// <param name="productName"></param>
        /// <returns>An instance of ManagedProductInfo</returns>
        public ManagedProductInfo GetManagedProduct(string productName)
        {
            // The lookup ignores case because of the dictionary's comparer. A null name makes
            // ContainsKey throw, and an unknown name returns null.
            if (managedProducts.ContainsKey(productName))
            { return managedProducts[productName].ManagedProductInfo; }

            return null;
        }

        public ManagedProductInfo RefreshProductInfo(string productName)
        {
            // Returns the reloaded info. It returns null when the product is unknown, when its
            // file is gone (the product is then removed), when it was updated in the last 100 ms,
            // or when the path contains the utility's own name.
            ManagedProductInfo mpi = null;
            string pluginFullPath;
            if (managedProducts.ContainsKey(productName) && ConvertProductNameToPlugin(productName, out pluginFullPath))
            {
                if (File.Exists(pluginFullPath))
                {
                    // For example, an entry updated 50 ms ago is left as it is, while one updated
                    // 2 seconds ago is reloaded through UpdatePluginInfoCache, which replaces its
                    // fields and may raise ProductUpdated.
                    var ts = DateTime.Now - managedProducts[productName].LastUpdate;
                    if (ts.TotalMilliseconds > 100 && !pluginFullPath.Contains("PelvaNia.AT_AU.Util"))
                        mpi = UpdatePluginInfoCache(pluginFullPath);
                }
                else
                {
                    // A vanished plugin file drops the product, rewrites storage and raises
                    // ProductRemoved.
                    RemovePluginFromManagedProducts(productName);
                }
            }

            return mpi;
        }

        #region public ForceRefreshInventory
        /// <summary>
        /// Rescan the current plugin folder.
        /// </summary>
        /// <remarks>Scans the plugin folder.</remarks>
        public void ForceRefreshInventory()
        {
            // Rebuilds on the calling thread and returns only after the scan, the storage write
            // and RefreshInventoryComplete have finished.
            this.UpdateManagedProducts();
        }
        #endregion

        #region private StartupTimerCallback
        private void StartupTimerCallback(object state)
        {
            // Dispose of the startup timer.
            if (this.startupTimer != null)
            {
                this.startupTimer.Dispose();
                this.startupTimer = null;
            }
            // Initialize if not already done so.
            if (!this.initialized)
            {
                // If Initialize fails, initialized stays false and the next callback tries again,
                // so a rebuild can run without a watcher in place.
                this.initialized = this.Initialize();
            }
            // New product/update information is only calculated if it has changed since the last invocation.  Get the cached
            // product/update information about this time, otherwise refresh the product and look for updates.

            if (!this.ReadMe())
                this.UpdateManagedProducts();

            // if the update is requested from GUI
            if (RefreshInventoryComplete != null)
            {
                try
                {
                    // Send blocks this pool thread until the handler has run on the creator's
                    // context; a handler exception is logged and does not stop the callback.
                    this.creationContext.Send(s => this.RefreshInventoryComplete(this, new EventArgs()), null);
                }
                catch (Exception ex)
                {
                    MyOutput.LogException(ex, ReflectionUtil.get_current_method_name(), string.Empty);
                }
            }
        }
        #endregion

        /// <summary>
        /// Busy thread for SAU
        /// </summary>
        /// <param name="state"></param>
        private void WorkerMethod(object state)
        {
            // New product/update information is only calculated if it has changed since the last invocation.  Get the cached
            // product/update information about this time, otherwise refresh the product and look for updates.

            if (!this.ReadMe())
                this.UpdateManagedProducts();

            // if the update is requested from GUI
            if (RefreshInventoryComplete != null)
            {
                // Ends the same way as StartupTimerCallback but without the timer or watcher
                // setup: load or rebuild, then notify through creationContext.
                try
                {
                    this.creationContext.Send(s => this.RefreshInventoryComplete(this, new EventArgs()), null);
                }
                catch (Exception ex)
                {
                    MyOutput.LogException(ex, ReflectionUtil.get_current_method_name(), string.Empty);
                }
            }
        }


        #region private initialize
        private bool Initialize()
        {
            // Stays false when PluginFolder is empty or when any step throws; the exception is
            // logged and not rethrown.
            bool success = false;
            try
            {
                if (!string.IsNullOrEmpty(this.PluginFolder))
                {
                    // Make sure the folder exists.
                    if (!Directory.Exists(this.PluginFolder))
                        Directory.CreateDirectory(this.PluginFolder);

                    // Create the folder watcher.
                    this.folderWatcher = new FileSystemWatcher(this.PluginFolder);
                    // The watcher covers only the folder's direct entries, because
                    // IncludeSubdirectories keeps its default of false, so events name product
                    // folders or files at the top level. Renames are not subscribed.
                    this.folderWatcher.Changed += new FileSystemEventHandler(this.PluginChanged);
                    this.folderWatcher.Created += new FileSystemEventHandler(this.PluginChanged);
                    this.folderWatcher.Deleted += new FileSystemEventHandler(this.PluginChanged);
                    // From here on, events arrive on pool threads, and PluginChanged can run while
                    // a scan is in progress.
                    this.folderWatcher.EnableRaisingEvents = true;
                    success = true;
                }
                else
                {
                    logger.Error("PluginManager.Initialize: failed: plugin folder name is invalid.");
                }
            }
            catch (Exception ex)
            {
                MyOutput.LogException(ex, ReflectionUtil.get_current_method_name(), string.Empty);
            }
            return success;
        }
        #endregion

        #region private plugin change events


        /// <summary>
        /// Event handler that fires each time a plugin changes.
        /// </summary>
        /// <param name="sender">The file system watcher that triggered the event.</param>
        /// <param name="args">The arguments associated with the event.</param>
        private void PluginChanged(object sender, FileSystemEventArgs args)
        {
            // Runs on a thread-pool thread, possibly while a scan is running. A deleted product
            // folder removes its product, and a changed one reloads it. Only Changed, Created and
            // Deleted are subscribed, so the default case is Created, which rebuilds the whole
            // inventory. Each case waits for a running scan to end before it touches the inventory.
            string productId = "";
            switch (args.ChangeType)
            {
                // One of the plugins has been deleted.
                case WatcherChangeTypes.Deleted:
                    lock (this.inventoryLock)
                    {
                        // An event path that matches no plugin folder gives an empty id, which
                        // RemovePluginFromManagedProducts ignores.
                        productId = this.FindManagedProduct(args.FullPath);
                        RemovePluginFromManagedProducts(productId);
                    }
                    break;
                // One of the plugins has changed.
                case WatcherChangeTypes.Changed:
                    lock (this.inventoryLock)
                    {
                        productId = this.FindManagedProduct(args.FullPath);
                        if (!string.IsNullOrEmpty(productId) && managedProducts.ContainsKey(productId))
                        {
                            // Goes through RefreshProductInfo, so a Changed event that arrives
                            // within 100 ms of the last reload of that product does nothing.
                            RefreshProductInfo(productId);
                        }
                    }
                    break;

                default:
                    // UpdateManagedProducts takes inventoryLock itself, so this case waits for any
                    // running scan before it clears the inventory.
                    this.UpdateManagedProducts();
                    break;
            }
        }

        private void RemovePluginFromManagedProducts(string key)
        {
            // An empty or unknown key does nothing: no storage write and no event.
            if (!string.IsNullOrEmpty(key) && managedProducts.ContainsKey(key))
            {
                managedProducts.Remove(key);
                // Storage is rewritten at once, so a later ReadMe does not bring the removed
                // product back.
                StoreMe();
                if (ProductRemoved != null)
                {
                    logger.Debug("{0} Plugin removed.", key);
                    try
                    {
                        // Handlers receive a new ManagedProductInfo that carries only the removed
                        // key, because the entry has already left the dictionary.
                        this.creationContext.Send(s => this.ProductRemoved(this, new ManagedProductInfoEventArgs() { ManagedProductInfo = new ManagedProductInfo(null) { ProductId = key } }), null);
                    }
                    catch (Exception ex)
                    {
                        MyOutput.LogException(ex, ReflectionUtil.get_current_method_name(), string.Empty);
                    }
                }
            }
        }

        private string FindManagedProduct(string folder)
        {
            string returnValue = string.Empty;
            foreach (var plugin in managedProducts.Values)
            {
                // Uses ordinal, case-sensitive equality against the folder that holds each plugin
                // file; the first match wins, and an empty string means no match. For example, an
                // event for "<PluginFolder>\A" matches a plugin loaded from
                // "<PluginFolder>\A\a.dll", and the entry from SAU_Product.txt matches
                // PluginFolder itself.
                if (string.Equals(folder, plugin.FileInfo.DirectoryName))
                {
                    returnValue = plugin.ManagedProductInfo.ProductId;
                    break;
                }
            };

            return returnValue;
        }
        #endregion

        #region private UpdateManagedProducts

        private void UpdateSubscription()
        {
            try
            {
                foreach (var pluginInfo in this.managedProducts.Values)
                {
                    // Only products flagged as subscriptions and MnS-applicable whose current
                    // subscription expiry is earlier than ExpiryDate are processed; any others are
                    // left alone.
                    if (pluginInfo.ManagedProductInfo.IsSubscription && pluginInfo.ManagedProductInfo.IsMnSApplicable)
                    {
                        if (pluginInfo.ManagedProductInfo.CurrentSubscriptionExpriy.CompareTo(pluginInfo.ManagedProductInfo.ExpiryDate) < 0)
                        {
                            SubscriptionParms parms = new SubscriptionParms();
                            parms.productid = pluginInfo.ManagedProductInfo.ProductId;
                            parms.expirydate = pluginInfo.ManagedProductInfo.ExpiryDate;
                            logger.Debug("UpdateSubscription: Launching thread to process subscriptions.");
                            // Starts one new thread for each qualifying product. Threads are
                            // foreground by default, so they can keep the process alive until they
                            // end, and each one creates its own sandbox domain inside
                            // ProcessSubscription.
                            Thread thread = new Thread(ProcessSubScriptThread);
                            thread.SetApartmentState(ApartmentState.MTA);
                            thread.Start(parms);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // An exception while starting threads is logged and ends the loop; threads already
                // started keep running.
                MyOutput.LogException(ex, ReflectionUtil.get_current_method_name(), string.Empty);
            }
        }

        private void ProcessSubScriptThread(object parms)
        {
            // The state must be a SubscriptionParms; a successful call only logs the returned
            // description.
            SubscriptionParms wrkparms = (SubscriptionParms)parms;
            try
            {
                string description = string.Empty;
                if (ProcessSubscription(wrkparms.productid, wrkparms.expirydate, out description))
                {
                    logger.Debug("ProcessSubscription: {0}", description);
                }
            }
            catch (Exception ex)
            {
                MyOutput.LogException(ex, ReflectionUtil.get_current_method_name(), string.Empty);
            }
        }

        private void UpdateManagedProducts()
        {
            MyOutput.LogBegin(ReflectionUtil.get_current_method_name(), "");
            lock (this.inventoryLock)
            {
                // Cleared first, so the inventory is empty for the length of the scan; code that
                // reads managedProducts without taking the lock can see it empty or partly filled.
                this.managedProducts.Clear();

                DateTime startTime = DateTime.Now;
                #region New! Flag inventoryInProcess determines if product need to be ignoring product overrides and subsequential data binding updates
                // While this flag is set, the loaders suppress ProductUpdated for each product
                // they load during the scan.
                this.inventoryInProcess = true;

                #endregion

                if (!string.IsNullOrEmpty(this.PluginFolder))
                {
                    // SAU_Product.txt in the folder root is read first, so its product is in the
                    // dictionary before any DLL is scanned.
                    UpdatePluginInfoCacheFromProductsFile(this.PluginFolder);
                    // Identify the product/update list of plugins.
                    var folders = Directory.Exists(PluginFolder) ? Directory.GetDirectories(PluginFolder) : new string[0];
                    logger.Debug("UpdateManagedProducts: {0} plugin folder(s) found.", folders.GetLength(0));
                    // Only the DLLs directly inside each subfolder are loaded; deeper folders and
                    // DLLs at the top of PluginFolder are not scanned.
                    foreach (var folder in folders)
                    {
                        var plugins = Directory.GetFiles(folder, "*.dll");
                        foreach (string plugin in plugins)
                            if (!plugin.Contains("PelvaNia.AT_AU.Util"))
                                UpdatePluginInfoCache(plugin);
                    }
                }

                TimeSpan ts = DateTime.Now - startTime;
                // Wall-clock milliseconds around the scan; for example, a scan that takes one and
                // a quarter seconds stores 1250, which StoreMe then writes because bUpdateDuration
                // is set.
                tsUpdateDuration = (int)ts.TotalMilliseconds;
                bUpdateDuration = true;

                // Store the product/update list in application storage.

                StoreMe();

                // Runs last and still inside the lock, after storage, so the subscription threads
                // start from the newly stored inventory.
                UpdateSubscription();
            }

            
            // Raised after the lock is released, so a handler that Send runs on another thread can
            // take inventoryLock without waiting on this thread.
            if (RefreshInventoryComplete != null)
            {
                try
                {
                    this.creationContext.Send(s => this.RefreshInventoryComplete(this, new EventArgs()), null);
                }
                catch (Exception ex)
                {
                    MyOutput.LogException(ex, ReflectionUtil.get_current_method_name(), string.Empty);
                }
            }
              

            #region End of inventoryInProcess
            // Cleared only after the event, so products reloaded by handlers during
            // RefreshInventoryComplete raise no ProductUpdated.
            this.inventoryInProcess = false;
            #endregion
            MyOutput.LogEnd(ReflectionUtil.get_current_method_name(), "");
        }
        #endregion

        #region private ConvertProductNameToPlugin
        private bool ConvertProductNameToPlugin(string productName, out string pluginFile)
        {
            bool returnResult = false;
            // Is the product available?
            if (managedProducts.ContainsKey(productName))
            {
                // Joins the stored folder and file name into one path; for example, folder
                // "<PluginFolder>\A" and name "a.dll" give "<PluginFolder>\A\a.dll". For the
                // SAU_Product.txt entry, the path is that text file itself.
                string directory = managedProducts[productName].FileInfo.DirectoryName;
                string filename = managedProducts[productName].FileInfo.Name;
                if (directory != null && filename != null)
                {
                    pluginFile = Path.Combine(directory, filename);
                    returnResult = true;
                }
                else
                { pluginFile = null; }
            }
            else
            { pluginFile = null; }

            // False, with pluginFile set to null, when the product is unknown; the lookup ignores
            // case.
            return returnResult;
        }
        #endregion

        #region private UpdatePluginCache

        /// <summary>
        /// Private function to read the plugin.dll and query what is plugin conspect from the plugin processor
        /// </summary>
        /// <param name="file">Plugin Processor</param>
        /// <returns>ManagedInfo from a detected product/plugin</returns>
        /// <remarks>Updates information about a plugin, this plugin plugged into the client</remarks>
        public ManagedProductInfo UpdatePluginInfoCache(string file)
        {
            // Also used by RefreshProductInfo for a single file, where ProductUpdated can fire
            // because no rebuild is in progress.
            MyOutput.LogBegin(ReflectionUtil.get_current_method_name(), "");

            logger.Debug("UpdatePluginInfoCache: Processing {0}", file);

            /* 
             * Plug-in's are loaded into their own AppDomain (which is CLR terminology for an address space).
             * The problem is that GC.Collect() isn't guaranteeed to remove the DLL from memory 100 percent of the time,
             * so they can't be loaded back into the existing AppDomain.
             * 
             * https://stackoverflow.com/questions/3956842/c-sharp-unloading-dll-back-to-appdomain
             */

            AppDomain currentDomain = null;
            ManagedProductInfo managedProductInfo = null;
            List<SoftwareUpdate> softwareUpdates = null;
            // Loaded per call; GetProductOverrides applies the stored overrides to the plugin's
            // info before updates are checked, and UpdateProductOverride writes the merged values
            // back afterwards.
            var productOverride = new ProductOverrides(true);

            try
            {
                currentDomain = AppDomain.CreateDomain("Sandbox" + Guid.NewGuid().ToString());
                string version = Assembly.GetExecutingAssembly().GetName().Version.ToString();
                byte[] publicKeyToken = Assembly.GetExecutingAssembly().GetName().GetPublicKeyToken();

                StringBuilder sb = new System.Text.StringBuilder(publicKeyToken.Length);
                for (int i = 0; i < publicKeyToken.Length; i++)
                {
                    sb.Append(publicKeyToken[i].ToString("x2"));
                }

                StringBuilder sbHandle = new StringBuilder();
                sbHandle.Append("PelvaNia.AT_AU.Util");
                if (sb.Length > 0)
                {
                    sbHandle.Append(", Version=" + version);
                    sbHandle.Append(", Culture=neutral");
                    sbHandle.Append(", PublicKeytoken=" + sb);
                }

                Wrapper wrapper = null;
                try
                {
                    // If the Wrapper can't be created, the failure goes to PluginStatus when it
                    // has handlers and to the log otherwise, and null is returned; the finally
                    // block still unloads the domain.
                    wrapper = (Wrapper)currentDomain.CreateInstanceAndUnwrap(
                        sbHandle.ToString(), "PelvaNia.AT_AU.Util.Wrapper");
                }
                catch (Exception ex)
                {
                    if (PluginStatus != null)
                    {
                        try
                        {
                            string msg = string.Format("PluginManager.UpdatePluginInfoCache failed to CreateInstanceAndUnwrap({0}):{1}",
                                        file, ex.Message);

                            this.creationContext.Send(s => this.PluginStatus(this,
                                new PluginStatusEventArgs(file, msg)), null);
                        }
                        catch (Exception eb)
                        {
                            MyOutput.LogException(eb, ReflectionUtil.get_current_method_name(), string.Empty);
                        }
                    }
                    else
                        MyOutput.LogException(ex, ReflectionUtil.get_current_method_name(), string.Empty);

                    return null;
                }

                string description;

                // Success adds or updates the product. FailedAuthentication and FailedActivation
                // forward LoadPlugin's text through PluginStatus. Any other result adds nothing
                // and raises no message.
                Wrapper.LoadPluginResult result = wrapper.LoadPlugin(file, out description);
                if (result == Wrapper.LoadPluginResult.Success)
                {
                    var fi = new FileInfo(file);
                    managedProductInfo = wrapper.ProductInfo;

                    if (productOverride == null)
                        productOverride = new ProductOverrides(true);

                    #region productOverride.GetProductOverrides(ref managedProductInfo);
                    productOverride.GetProductOverrides(ref managedProductInfo);

                    #endregion

                    // The info is passed by ref, so the code below uses whatever CheckForUpdates
                    // leaves in managedProductInfo; if that is null, the dictionary and events are
                    // skipped.
                    softwareUpdates = this.updateManagerProperty.CheckForUpdates(ref managedProductInfo);

                    if (managedProductInfo != null)
                    {
                        // Add/Replace the product in the dictionary.
                        bool productChanged;
                        // The key check ignores case, so a plugin that reports a differently cased
                        // id updates the same entry.
                        if (this.managedProducts.ContainsKey(managedProductInfo.ProductId))
                        {
                            logger.Debug("UpdatePluginInfoCache: Updating ProductInfo for {0}", managedProductInfo.ProductId);
                            logger.Debug("UpdatePluginInfoCache:    Available updates {0}", softwareUpdates.Count);
                            // Compared with Equals before the fields are replaced. The existing
                            // PluginInfo object is kept and updated in place, with a new FileInfo,
                            // timestamp, info and update list.
                            productChanged = !this.managedProducts[managedProductInfo.ProductId].ManagedProductInfo.Equals(managedProductInfo);
                            this.managedProducts[managedProductInfo.ProductId].FileInfo = fi;
                            this.managedProducts[managedProductInfo.ProductId].LastUpdate = DateTime.Now;
                            this.managedProducts[managedProductInfo.ProductId].ManagedProductInfo = managedProductInfo;
                            this.managedProducts[managedProductInfo.ProductId].SoftwareUpdates = softwareUpdates;
                        }
                        else
                        {
                            logger.Debug("UpdatePluginInfoCache: Adding ProductInfo for {0}", managedProductInfo.ProductId);
                            logger.Debug("UpdatePluginInfoCache:    Available updates {0}", softwareUpdates.Count);
                            try
                            {
                                // The key is stored in lower case; because the comparer ignores
                                // case, lookups in any casing still find it. A failed Add is
                                // swallowed, and productChanged is set anyway.
                                this.managedProducts.Add(managedProductInfo.ProductId.ToLower(),
                                    new PluginInfo()
                                    {
                                        FileInfo = fi,
                                        LastUpdate = DateTime.Now,
                                        ManagedProductInfo = managedProductInfo,
                                        SoftwareUpdates = softwareUpdates
                                    });
                            }
                            catch
                            {
                            }
                            productChanged = true;
                        }

                        // Written for new and existing products alike, so the override store
                        // always holds the latest expiry and link values from the plugin.
                        productOverride.UpdateProductOverride(managedProductInfo.ProductId,
                                                              managedProductInfo.ExpiryStatus,
                                                              managedProductInfo.linkBusCare,
                                                              managedProductInfo.ExpiryDate,
                                                              managedProductInfo.linkChat,
                                                              managedProductInfo.linkInvoice,
                                                              managedProductInfo.LastNotifyInvoiceDate,
                                                              managedProductInfo.LastNotifyUpdateAvailDate);

                        // Indicate that a product has been updated.
                        if (!this.inventoryInProcess & productChanged && ProductUpdated != null)
                        {
                            // ProductUpdated fires only outside a rebuild, and only when the
                            // product is new or its info no longer equals the old one.
                            try
                            {
                                this.creationContext.Send(s => this.ProductUpdated(this,
                                    new ManagedProductInfoEventArgs() { ManagedProductInfo = managedProductInfo }), null);
                            }
                            catch (Exception ex)
                            {
                                MyOutput.LogException(ex, ReflectionUtil.get_current_method_name(), string.Empty);
                            }
                        }

                        // Indicate plugin loaded in status bar.
                        if (PluginStatus != null)
                        {
                            // A success message is sent for every loaded plugin, even during a
                            // rebuild when ProductUpdated is suppressed.
                            try
                            {
                                string msg = string.Format("{0} plugin successfully loaded", managedProductInfo.ProductId);
                                this.creationContext.Send(s => this.PluginStatus(this,
                                    new PluginStatusEventArgs(file, msg)), null);
                            }
                            catch (Exception ex)
                            {
                                MyOutput.LogException(ex, ReflectionUtil.get_current_method_name(), string.Empty);
                            }
                        }
                    }
                }
                else if (result == Wrapper.LoadPluginResult.FailedAuthentication ||
                         result == Wrapper.LoadPluginResult.FailedActivation)
                {
                    if (PluginStatus != null)
                    {
                        try
                        {
                            this.creationContext.Send(s => this.PluginStatus(this,
                                new PluginStatusEventArgs(file, description)), null);
                        }
                        catch (Exception ex)
                        {
                            MyOutput.LogException(ex, ReflectionUtil.get_current_method_name(), string.Empty);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any other exception, from domain creation through the override store, is
                // reported through PluginStatus if it has handlers and logged otherwise; the
                // result stays as far as it got.
                if (PluginStatus != null)
                {
                    try
                    {
                        string msg = "PluginManager.UpdatePluginInfoCache() failed: " + ex.Message;
                        this.creationContext.Send(s => this.PluginStatus(this,
                            new PluginStatusEventArgs(file, msg)), null);
                    }
                    catch (Exception eb)
                    {
                        MyOutput.LogException(eb, ReflectionUtil.get_current_method_name(), string.Empty);
                    }
                }
                else
                    MyOutput.LogException(ex, ReflectionUtil.get_current_method_name(), string.Empty);
            }
            finally
            {
                if (currentDomain != null)
                    AppDomain.Unload(currentDomain);
            }
            logger.Debug("UpdatePluginInfoCache: End");
            // Returns the plugin's info as changed by overrides and CheckForUpdates; it is null
            // when the plugin failed to load or the Wrapper could not be created.
            return managedProductInfo;
        }

        public ManagedProductInfo UpdatePluginInfoCacheFromProductsFile(string pluginFolder)
        {
            // Builds the product's info from key:value lines in a text file instead of querying a
            // plugin DLL.
            ManagedProductInfo managedProductInfo = new ManagedProductInfo();
            string sau_file;
            string sau_Product = Path.Combine(pluginFolder, "SAU_Product.txt");
            // A missing file returns null before anything is logged or loaded.
            if (File.Exists(sau_Product) == false)
            { return null; }

            MyOutput.LogBegin(ReflectionUtil.get_current_method_name(), "");
             
            logger.Debug("UpdatePluginInfoCache: Processing {0}", sau_Product);

            if (File.Exists(sau_Product))
            {
                using (StreamReader prod_file = new StreamReader(sau_Product))
                {
                    while ((sau_file = prod_file.ReadLine()) != null)
                    {
                        // Splits on every colon and keeps only the first two parts; for example,
                        // "DisplayName: A:B" gives " A", which trims to "A". Keys must match
                        // exactly, in case and with no spaces around them. Lines with a blank key
                        // or value, and unknown keys, are ignored, and a repeated key overwrites
                        // the earlier value.
                        string[] words = sau_file.Split(':');
                        if (words.Length > 1 && String.IsNullOrWhiteSpace(words[0]) == false && String.IsNullOrWhiteSpace(words[1]) == false)
                        {
                            SAUData pd = new SAUData();
                            switch (words[0])
                            {
                                case "ProductID":
                                    managedProductInfo.ProductId = words[1].Trim();
                                    managedProductInfo.SID.ProductID = words[1].Trim();
                                    break;
                                case "DisplayName":
                                    managedProductInfo.DisplayName = words[1].Trim();
                                    break;

                                case "ProductLineName":
                                    managedProductInfo.ProductLineName = words[1].Trim();
                                    break;

                                case "VersionID":
                                    managedProductInfo.VersionId = words[1].Trim();
                                    break;

                                case "Locale":
                                    managedProductInfo.Locale = words[1].Trim();
                                    break;

                                case "ClientID":
                                    managedProductInfo.ClientId = words[1].Trim();
                                    break;

                                case "SerialNumber":
                                    managedProductInfo.SerialNumber = words[1].Trim();
                                    managedProductInfo.SID.SerialNumber = words[1].Trim();
                                    break;
                            }
                        }
                    }
                }
            }

            /* 
             * Plug-in's are loaded into their own AppDomain (which is CLR terminology for an address space).
             * The problem is that GC.Collect() isn't guaranteeed to remove the DLL from memory 100 percent of the time,
             * so they can't be loaded back into the existing AppDomain.
             * 
             * https://stackoverflow.com/questions/3956842/c-sharp-unloading-dll-back-to-appdomain
             */
            AppDomain currentDomain = null;
            List<SoftwareUpdate> softwareUpdates = null;
            var productOverride = new ProductOverrides(true);

            try
            {
                currentDomain = AppDomain.CreateDomain("Sandbox" + Guid.NewGuid().ToString());
                string version = Assembly.GetExecutingAssembly().GetName().Version.ToString();
                byte[] publicKeyToken = Assembly.GetExecutingAssembly().GetName().GetPublicKeyToken();

                StringBuilder sb = new System.Text.StringBuilder(publicKeyToken.Length);
                for (int i = 0; i < publicKeyToken.Length; i++)
                {
                    sb.Append(publicKeyToken[i].ToString("x2"));
                }

                StringBuilder sbHandle = new StringBuilder();
                sbHandle.Append("PelvaNia.AT_AU.Util");
                if (sb.Length > 0)
                {
                    sbHandle.Append(", Version=" + version);
                    sbHandle.Append(", Culture=neutral");
                    sbHandle.Append(", PublicKeytoken=" + sb);
                }

                Wrapper wrapper = null;
                try
                {
                    // If the Wrapper can't be created, null is returned and no event is raised;
                    // the failure is logged only when PluginStatus has no handlers.
                    wrapper = (Wrapper)currentDomain.CreateInstanceAndUnwrap(
                        sbHandle.ToString(), "PelvaNia.AT_AU.Util.Wrapper");
                }
                catch (Exception ex)
                {
                    if (PluginStatus == null)
                        MyOutput.LogException(ex, ReflectionUtil.get_current_method_name(), string.Empty);

                    return null;
                }

                // The text file itself is stored as the product's FileInfo, so
                // ConvertProductNameToPlugin returns the path of this file and FindManagedProduct
                // matches PluginFolder.
                FileInfo fi = new FileInfo(sau_Product);

                if (productOverride == null)
                    productOverride = new ProductOverrides(true);

                #region productOverride.GetProductOverrides(ref managedProductInfo);
                productOverride.GetProductOverrides(ref managedProductInfo);

                #endregion

                softwareUpdates = this.updateManagerProperty.CheckForUpdates(ref managedProductInfo);

                if (managedProductInfo != null)
                {
                    // Add/Replace the product in the dictionary.
                    bool productChanged;
                    // Add or replace follows the same rules as UpdatePluginInfoCache, including
                    // the lower-cased key and the swallowed Add failure.
                    if (this.managedProducts.ContainsKey(managedProductInfo.ProductId))
                    {
                        logger.Debug("UpdatePluginInfoCache: Updating ProductInfo for {0}", managedProductInfo.ProductId);
                        logger.Debug("UpdatePluginInfoCache:    Available updates {0}", softwareUpdates.Count);
                        productChanged = !this.managedProducts[managedProductInfo.ProductId].ManagedProductInfo.Equals(managedProductInfo);
                        this.managedProducts[managedProductInfo.ProductId].FileInfo = fi;
                        this.managedProducts[managedProductInfo.ProductId].LastUpdate = DateTime.Now;
                        this.managedProducts[managedProductInfo.ProductId].ManagedProductInfo = managedProductInfo;
                        this.managedProducts[managedProductInfo.ProductId].SoftwareUpdates = softwareUpdates;
                    }
                    else
                    {
                        logger.Debug("UpdatePluginInfoCache: Adding ProductInfo for {0}", managedProductInfo.ProductId);
                        logger.Debug("UpdatePluginInfoCache:    Available updates {0}", softwareUpdates.Count);
                        try
                        {
                            this.managedProducts.Add(managedProductInfo.ProductId.ToLower(),
                                new PluginInfo()
                                {
                                    FileInfo = fi,
                                    LastUpdate = DateTime.Now,
                                    ManagedProductInfo = managedProductInfo,
                                    SoftwareUpdates = softwareUpdates
                                });
                        }
                        catch
                        {
                        }
                        productChanged = true;
                    }

                    productOverride.UpdateProductOverride(managedProductInfo.ProductId,
                                                          managedProductInfo.ExpiryStatus,
                                                          managedProductInfo.linkBusCare,
                                                          managedProductInfo.ExpiryDate,
                                                          managedProductInfo.linkChat,
                                                          managedProductInfo.linkInvoice,
                                                          managedProductInfo.LastNotifyInvoiceDate,
                                                          managedProductInfo.LastNotifyUpdateAvailDate);

                    // Indicate that a product has been updated.
                    if (!this.inventoryInProcess & productChanged && ProductUpdated != null)
                    {
                        // Fires only outside a rebuild; during UpdateManagedProducts it is always
                        // suppressed, because the flag is set before this method runs. No
                        // PluginStatus message is sent for this product.
                        try
                        {
                            this.creationContext.Send(s => this.ProductUpdated(this,
                                new ManagedProductInfoEventArgs() { ManagedProductInfo = managedProductInfo }), null);
                        }
                        catch (Exception ex)
                        {
                            MyOutput.LogException(ex, ReflectionUtil.get_current_method_name(), string.Empty);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Exceptions are logged only when PluginStatus has no handlers, and are dropped
                // otherwise.
                if (PluginStatus == null)
                {
                    MyOutput.LogException(ex, ReflectionUtil.get_current_method_name(), string.Empty);
                }
            }
            finally
            {
                if (currentDomain != null)
                    AppDomain.Unload(currentDomain);
            }
            logger.Debug("UpdatePluginInfoCache: End");
            // Returns the parsed info even when a later step threw; null comes back only when the
            // file is missing or the Wrapper could not be created.
            return managedProductInfo;
        }
        #endregion

        #region private Dispose  
        /// <summary>
        /// Private function used to clean up current thread to garbage collection.
        /// </summary>
        /// <param name="disposing"></param>
        private void Dispose(bool disposing)
        {
            if (!this.disposed)
            {
                // Only an explicit Dispose releases the watcher; the finalizer path skips it.
                if (disposing)
                {
                    this.DisposeFolderWatcher();
                }
                this.disposed = true;
            }
        }

        /// <summary>
        /// Private Function used to immediately clean up file folder view watcher
        /// </summary>
        private void DisposeFolderWatcher()
        {
            if (this.folderWatcher != null)
            {
                // Handlers are detached before disposing; a new delegate for the same method and
                // target removes the earlier subscription, because delegates compare by target and
                // method.
                this.folderWatcher.Changed -= new FileSystemEventHandler(this.PluginChanged);
                this.folderWatcher.Created -= new FileSystemEventHandler(this.PluginChanged);
                this.folderWatcher.Deleted -= new FileSystemEventHandler(this.PluginChanged);
                this.folderWatcher.Dispose();
                this.folderWatcher = null;
            }
        }
        #endregion

        #region private StoreMe

        /// <summary>
        /// Stores the managed products dictionary.
        /// </summary>
        /// <returns>True lets client know successfuly stores ManagedProduct w/o error</returns>
        private bool StoreMe()
        {
            MyOutput.LogBegin(ReflectionUtil.get_current_method_name(), "");

            StorageWrapper wrapper = new StorageWrapper();
            // Sized to the current count; the snapshot itself is taken under the lock below.
            wrapper.tempdataitems = new List<ProductStorage>(this.managedProducts.Count);

            ProductActions pa = new ProductActions(false);
            ProductOverrides po = new ProductOverrides(false);
            // The lock is re-entrant for the same thread, so calls from UpdateManagedProducts and
            // PluginChanged, which already hold it, go straight through.
            lock (this.inventoryLock)
            {
                foreach (string productId in this.managedProducts.Keys)
                {
                    // For each product, this records a ProductStorage entry, its download action
                    // and its overrides; the override code is stored as an empty string.
                    wrapper.tempdataitems.Add(new ProductStorage(productId, this.managedProducts[productId]));
                    pa.AddProductAction(
                        productId,
                        this.managedProducts[productId].ManagedProductInfo.DownloadAction,
                        this.managedProducts[productId].ManagedProductInfo.ProductLineName);

                    po.AddProductOverride(productId, String.Empty,
                        this.managedProducts[productId].ManagedProductInfo.ProductLineName,
                        this.managedProducts[productId].ManagedProductInfo.ExpiryStatus,
                        this.managedProducts[productId].ManagedProductInfo.ExpiryDate,
                        this.managedProducts[productId].ManagedProductInfo.linkBusCare,
                        this.managedProducts[productId].ManagedProductInfo.linkChat,
                        this.managedProducts[productId].ManagedProductInfo.linkInvoice);
                }
            }

            // Only a store that follows a scan writes the duration and stamps dtmLastUpdate; other
            // stores leave both at the values StorageWrapper is constructed with.
            if (bUpdateDuration)
            {
                wrapper.tsUpdateDuration = this.tsUpdateDuration;
                wrapper.dtmLastUpdate = dtmLastUpdate = DateTime.Now;
                bUpdateDuration = false;
            }

            StreamWriter streamWriter = null;
            var result = false;

            try
            {
                string iPath = SAU_Environment.GetAppStoragePath(FILENAME);
                XmlSerializer serializer = new XmlSerializer(typeof(StorageWrapper));
                // Opened with append set to false, so each store replaces the whole file.
                streamWriter = new StreamWriter(iPath, false);
                serializer.Serialize(streamWriter, wrapper);
                result = true;
            }
            catch (Exception ex)
            {
                MyOutput.LogException(ex, ReflectionUtil.get_current_method_name(), string.Empty);
            }
            finally
            {
                if (streamWriter != null)
                    streamWriter.Close();
                // Placed in finally, so the actions and overrides are saved even when the XML
                // write fails.
                pa.StoreMe();
                po.StoreMe();
            }

            MyOutput.LogEnd(ReflectionUtil.get_current_method_name(), String.Format("saved = {0}", result));
            // True only when serialization finished without an exception.
            return result;
        }
        #endregion

        #region private ReadMe
        /// <summary>
        /// Private functino to read from memory eg memory card/hard drive the product serial numbers and other pertinet information.
        /// </summary>
        /// <returns>True lets client know that information has been successfuly read from physical storate media </returns> 
        private bool ReadMe()
        {
            StreamReader streamReader = null;
            // result becomes true whenever the file exists and deserializes, even if no stored
            // product is kept.
            bool result = false, updateProductActions = false;
            try
            {
                string iPath = SAU_Environment.GetAppStoragePath(FILENAME);
                if (File.Exists(iPath))
                {
                    ProductActions pa = new ProductActions(true);
                    ProductOverrides po = new ProductOverrides(true);
                    XmlSerializer serializer = new XmlSerializer(typeof(StorageWrapper));
                    streamReader = new StreamReader(iPath);
                    var wrapper = (StorageWrapper)serializer.Deserialize(streamReader);
                    lock (this.inventoryLock)
                    {
                        foreach (var product in wrapper.tempdataitems)
                        {
                            // An entry whose plugin file has gone is not added, and it triggers a
                            // storage rewrite at the end.
                            if (File.Exists(product.Value.FileInfo.ToString()))
                            {
                                // Download action and override code are taken from their own
                                // stores, which replace the values saved in the XML.
                                product.Value.ManagedProductInfo.DownloadAction = pa.GetProductAction(product.Key);
                                product.Value.ManagedProductInfo.OverrideCode = po.GetProductOverride(product.Key);

                                try
                                {
                                    // Added without clearing the dictionary first; an existing key
                                    // makes Add throw, the exception is ignored, and the in-memory
                                    // entry wins.
                                    this.managedProducts.Add(product.Key, product.Value);
                                }
                                catch
                                {
                                }
                            }
                            else
                            {
                                updateProductActions = true;
                            }
                        }
                    }

                    // Restores the last scan duration and the time of the last stored rebuild,
                    // which GetLastUpdate returns.
                    this.tsUpdateDuration = wrapper.tsUpdateDuration;
                    this.dtmLastUpdate = wrapper.dtmLastUpdate;
                    result = true;
                }
                else
                    logger.Warn("ReadMe - PluginManager: {0} not found.", iPath);
            }
            catch (Exception ex)
            {
                MyOutput.LogException(ex, ReflectionUtil.get_current_method_name(), string.Empty);
            }
            finally
            {
                if (streamReader != null)
                    streamReader.Close();
            }

            // Rewrites storage without the dropped products, so they are not checked again; this
            // runs after the reader is closed because StoreMe opens the same file for writing.
            if (updateProductActions)
                StoreMe();
            return result;
        }
        #endregion

        #endregion

    }
}

/*
 * Loads a plugin assembly after a signature check and exposes the first matching plugin type
 * through a MarshalByRefObject, so callers in another application domain reach it through a proxy.
 * LoadPlugin finds the type, creates it and wraps it in a ManagedProduct, which becomes the plugin
 * field the other members read. ProductInfo copies the cached plugin values into a new
 * ManagedProductInfo. The action methods forward to the plugin, or return a fixed message when
 * nothing is loaded. PluginStatusEventArgs carries a file name and error text, both empty by
 * default.
 */
using System;
using System.Linq;
using System.Reflection;
using NLog;
using Sage.Ssdp.Security.Client;

/*
 * This file wraps the plug-in assembly into an object that can be returned through a process boundary
 * Further explanation here:
 * http://msdn.microsoft.com/en-us/library/system.appdomain.createinstanceandunwrap.aspx
 */

namespace PelvaNia.AT_AU.Util
{
    public class PluginStatusEventArgs : EventArgs
    {
        public string FileName { get; set; }
        public string ErrorDescription { get; set; }
        public PluginStatusEventArgs()
        {
            FileName = string.Empty;
            ErrorDescription = string.Empty;
        }
        public PluginStatusEventArgs(string file, string description)
        {
            FileName = file;
            ErrorDescription = description;
        }
    }

    public class Wrapper : MarshalByRefObject
    {
        private static readonly Logger logger = LogManager.GetCurrentClassLogger();
        private Assembly assembly;
        private IManagedProduct3 plugin;
        private ManagedProduct product;

        public enum LoadPluginResult { Unknown = 0, FailedAuthentication, NotAPlugin, FailedActivation, Success };
        /// <summary>
        /// description is assigned on every path, so callers always get text that matches the
        /// result. The assembly is loaded only after AuthenticateSignedAssembly accepts the file,
        /// and a rejected file is never loaded.
        /// </summary>
        public LoadPluginResult LoadPlugin(string file, out string description)
        {
            MyOutput.LogBegin(ReflectionUtil.get_current_method_name());
            logger.Debug("LoadPlugin: File: {0}", file);
            LoadPluginResult result = LoadPluginResult.Unknown;
            if (AuthenticationHelper.AuthenticateSignedAssembly(file))
            {
                try
                {
                    assembly = Assembly.LoadFrom(file);

                    //http://stackoverflow.com/questions/858599/how-to-identify-if-a-type-implements-an-interface-with-c-sharp-reflection
                    foreach (var t in assembly.GetTypes().Where(
                        t => t.IsClass && t.IsPublic && (
                            // use the fully qualified namespace
                            t.GetInterface("PelvaNia.AT_AU.Util.IManagedProduct") != null ||
                                     t.GetInterface("PelvaNia.AT_AU.Util.IManagedProduct2") != null ||
                                     t.GetInterface("PelvaNia.AT_AU.Util.IManagedProduct3") != null)))
                    {
                        // Only the first public class that implements any of the three interfaces,
                        // matched by full name, is used, and the break ignores the rest.
                        // CreateInstance needs a public parameterless constructor; a failure there
                        // lands in the general catch as FailedActivation.
                        object plugin_instance = Activator.CreateInstance(t);
                        // ManagedProduct catches its own reflection errors, so a plugin whose
                        // getters fail still counts as Success, with the unread properties left at
                        // their defaults.
                        product = new ManagedProduct(plugin_instance, t);
                        plugin = product;
                        result = LoadPluginResult.Success;
                        break;
                    }
                    // Success is set only inside the loop, so a file with no matching type falls
                    // through to NotAPlugin.
                    if (result == LoadPluginResult.Success)
                    {
                        description = file+ " loaded successfully as a plugin.";
                        logger.Debug("LoadPlugin: File loaded successfully as a plugin.");
                    }
                    else
                    {
                        result = LoadPluginResult.NotAPlugin;
                        description = file+ " is not a plugin.";
                        logger.Debug("LoadPlugin: File is not a plugin.");
                    }
                }
                catch (ReflectionTypeLoadException e)
                {
                    // GetTypes throws ReflectionTypeLoadException when some types cannot be
                    // loaded, typically because a referenced assembly is absent. Each loader
                    // exception is logged with its index.
                    logger.Error("LoadPlugin: File failed to load as a plugin, missing dependency.");
                    MyOutput.LogException(e, ReflectionUtil.get_current_method_name());
                    if (e.LoaderExceptions != null)
                    {
                        for (int i = 0; i < e.LoaderExceptions.Count(); i++)
                        {
                            logger.Warn("Exceptions:{0}:{1}", i, e.LoaderExceptions[i].Message);
                        }
                    }
                    result = LoadPluginResult.FailedActivation;
                    description = String.Format("File failed to load as a plugin, missing dependency");
                }
                catch (Exception e)
                {
                    result = LoadPluginResult.FailedActivation;
                    description = String.Format("{0} contained the correct type but could not be activated.", file);
                    logger.Error("LoadPlugin: File contained the correct type but could not be activated.");
                    MyOutput.LogException(e, ReflectionUtil.get_current_method_name());
                }
            }
            else
            {
                result = LoadPluginResult.FailedAuthentication;
                description = file+ " file is not signed correctly";
                logger.Error("LoadPlugin: \"{0}\" is not signed correctly", file);
            }
            MyOutput.LogEnd(ReflectionUtil.get_current_method_name());
            return result;
        }
        public ManagedProductInfo ProductInfo
        {
            get
            {
                ManagedProductInfo result = null;
                if (plugin != null)
                {
                    // A new ManagedProductInfo is built on each read from the values
                    // ManagedProduct cached at load time. The property returns null until
                    // LoadPlugin succeeds.
                    result = new ManagedProductInfo(plugin)
                    {
                        ProductId = plugin.ProductId,
                        ProductLineName=plugin.ProductLineName,
                        VersionId = plugin.VersionId,
                        SerialNumber = plugin.SerialNumber,
                        ClientId = plugin.ClientId,
                        Locale = plugin.Locale,
                        DisplayName = plugin.DisplayName,
                        IsNotifyOnly = plugin.IsNotifyOnly,
                        IsInstalled = plugin.IsInstalled,
                        IsSubscription = plugin.IsSubscription,
                        InvoiceSearchParms = plugin.InvoiceSearchParms,
                        CurrentSubscriptionExpriy = plugin.CurrentSubscriptionExpriy,
                        Executables = plugin.Executables,
                        Attributes = plugin.Attributes
                    };
                }
                return result;
            }
        }

        public string CloseProduct()
        {
            // Each action forwards to ManagedProduct, which returns an Error-prefixed string
            // instead of throwing. Without a loaded plugin, a fixed message is returned instead.
            return plugin == null ? "A plugin has not been loaded" : plugin.CloseProduct();
        }
        public string PreInstallActions()
        {
            return plugin == null ? "A plugin has not been loaded" : plugin.PreInstallActions();
        }
        public string PostInstallActions()
        {
            return plugin == null ? "A plugin has not been loaded" : plugin.PostInstallActions();
        }
        public string ProcessSubscription(DateTime expriydate)
        {
            return plugin == null ? "A plugin has not been loaded" : plugin.ProcessSubscription(expriydate);
        }
    }
}

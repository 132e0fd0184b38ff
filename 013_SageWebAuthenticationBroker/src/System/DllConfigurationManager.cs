/*
 * Gives each assembly its own appSettings: the entry assembly gets the process configuration,
 * while any other calling assembly gets settings read once from a config file beside its own DLL
 * and cached by assembly full name.
 */
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Configuration;
using System.Reflection;

namespace System
{
    public static class DllConfigurationManager
    {
        private const string ConfigExtension = ".config";
        private static Dictionary<string, NameValueCollection> _configurationMappings = new Dictionary<string, NameValueCollection>();

        public static NameValueCollection AppSettings
        {
            get
            {
                // The assembly that called this getter decides which settings are returned; when
                // there is no entry assembly the comparison is false, so the library path is
                // taken.
                var callingAssembly = Assembly.GetCallingAssembly();
                var entryAssembly = Assembly.GetEntryAssembly();
                return true == callingAssembly.Equals(entryAssembly) ? ConfigurationManager.AppSettings : GetLibraryAppSettings(callingAssembly);
            }
        }

        private static NameValueCollection GetLibraryAppSettings(Assembly assembly)
        {
            if (null == assembly)
            {
                throw new ArgumentNullException("assembly");
            }

            // Once loaded, settings come from the cache, so later edits to the file are not seen.
            if (_configurationMappings.ContainsKey(assembly.FullName))
            {
                return _configurationMappings[assembly.FullName];
            }

            // For example, settings for Lib.dll are read from Lib.dll.config in the same folder.
            var configFile = assembly.Location + ConfigExtension;
            var configuration = ConfigurationManager.OpenMappedExeConfiguration(new ExeConfigurationFileMap { ExeConfigFilename = configFile }, ConfigurationUserLevel.None);

            var appSettings = new NameValueCollection();
            // Values are copied into a new collection that is separate from the opened
            // Configuration object.
            foreach (var key in configuration.AppSettings.Settings.AllKeys)
            {
                appSettings.Add(key, configuration.AppSettings.Settings[key].Value);
            }
            _configurationMappings.Add(assembly.FullName, appSettings);
            return appSettings;
        }
    }
}

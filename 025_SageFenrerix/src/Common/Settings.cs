using System;
using System.Configuration;
using System.Linq;
using System.Reflection;

namespace Sage.Fenrerix.Common
{
    /// <summary>
    /// Reads the library's own settings (Environment, DeveloperId) from the appSettings of the
    /// config file beside the DLL.
    /// </summary>
    public class Settings
    {
        private const string ConfigExtension = ".config";
        private readonly string _fileName = Assembly.GetExecutingAssembly().Location + ConfigExtension;

        /// <summary>
        /// Returns the stored value, or <paramref name="defaultValue"/> when the key is missing.
        /// An enum value that does not parse gives the default as well.
        /// </summary>
        public T ReadValue<T>(string key, T defaultValue)
        {
            if (string.IsNullOrWhiteSpace(key))
                throw new ArgumentNullException(nameof(key));

            var settings = ConfigurationManager.OpenMappedExeConfiguration(new ExeConfigurationFileMap { ExeConfigFilename = _fileName }, ConfigurationUserLevel.None).AppSettings.Settings;
            var name = settings.AllKeys.FirstOrDefault(k => k.Equals(key, StringComparison.OrdinalIgnoreCase));
            if (name == null)
                return defaultValue;

            if (typeof(T).IsEnum)
            {
                try
                {
                    return (T)Enum.Parse(typeof(T), settings[name].Value, true);
                }
                catch
                {
                    return defaultValue;
                }
            }
            return (T)Convert.ChangeType(settings[name].Value, typeof(T));
        }
    }
}

using System;
using System.Collections.Generic;
using System.Configuration;
using System.Security.Cryptography;
using System.Text;
using Lorvovia.BankingCloud.Interfaces;

namespace Lorvovia.BankingCloud.Common
{
    /// <summary>
    /// Settings that start from the values in the config file next to this assembly, where
    /// Settings keeps them, and are then kept for the life of the instance only. Secure values
    /// are protected with ProtectedData for the current user, not with Settings' password-derived key,
    /// and read back for that user only.
    /// </summary>
    public class MemorySettings : ISettings
    {
        private readonly Dictionary<string, string> _values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public MemorySettings()
        {
            foreach (KeyValueConfigurationElement setting in ConfigurationManager.OpenExeConfiguration(GetType().Assembly.Location).AppSettings.Settings)
            {
                _values[setting.Key] = setting.Value;
            }
        }

        private static string EncryptData(string data)
        {
            return string.IsNullOrEmpty(data) ? string.Empty
                : Convert.ToBase64String(ProtectedData.Protect(Encoding.Unicode.GetBytes(data), null, DataProtectionScope.CurrentUser));
        }

        private static string DecyptData(string data)
        {
            return string.IsNullOrEmpty(data) ? string.Empty
                : Encoding.Unicode.GetString(ProtectedData.Unprotect(Convert.FromBase64String(data), null, DataProtectionScope.CurrentUser));
        }

        private T Read<T>(string key, T defaultValue, Func<string, string> decode)
        {
            if (string.IsNullOrWhiteSpace(key))
            {
                throw new ArgumentNullException(nameof(key));
            }
            if (!_values.TryGetValue(key, out var stored))
            {
                return defaultValue;
            }
            if (!typeof(T).IsEnum)
            {
                return (T)Convert.ChangeType(decode(stored), typeof(T));
            }
            try
            {
                return (T)Enum.Parse(typeof(T), decode(stored), true);
            }
            catch
            {
                return defaultValue;
            }
        }

        private void Write(string key, string value)
        {
            if (string.IsNullOrWhiteSpace(key))
            {
                throw new ArgumentNullException(nameof(key));
            }
            _values[key] = value;
        }

        public T ReadValue<T>(string key, T defaultValue) => Read(key, defaultValue, v => v);
        public T ReadSecureValue<T>(string key, T defaultValue) => Read(key, defaultValue, DecyptData);
        public void WriteValue(string key, object value) => Write(key, value?.ToString());
        public void WriteSecureValue(string key, object value) => Write(key, EncryptData(value?.ToString()));
    }
}

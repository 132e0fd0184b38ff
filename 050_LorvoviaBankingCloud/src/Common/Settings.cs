using System;
using System.IO;
using System.Configuration;
using System.Linq;
using System.Reflection;
using System.Security;
using System.Security.Cryptography;
using System.Runtime.InteropServices;
using System.Text;
using Lorvovia.BankingCloud.Interfaces;

namespace Lorvovia.BankingCloud.Common
{
    public class Settings : ISettings
    {
        #region Private Properties/Variables

        private const string ConfigExtension = ".config";

        /// <summary>
        /// The password stays in a SecureString and is only turned into a plain string for the
        /// short time needed to derive a key.
        /// </summary>
        private readonly SecureString _password;
        private readonly string _fileName;
        private readonly byte[] _entropy;

        /// <summary>
        /// Derives from the password and entropy alone, so the same inputs always give the same key
        /// and IV, and old values stay readable.
        /// </summary>
        private Rfc2898DeriveBytes GenerateKey()
        {
            var p = IntPtr.Zero;
            try
            {
                p = Marshal.SecureStringToGlobalAllocUnicode(_password);
                return new Rfc2898DeriveBytes(Marshal.PtrToStringUni(p), _entropy);
            }
            finally
            {
                // Runs even if derivation throws, so the unmanaged copy of the password is wiped
                // and freed.
                Marshal.ZeroFreeGlobalAllocUnicode(p);
            }
        }

        private string EncryptData(string data)
        {
            if (string.IsNullOrEmpty(data))
            {
                return string.Empty;
            }

            var key = GenerateKey();
            using (var managed = new AesManaged())
            {
                // Key first, then IV, from the one derive stream; decryption must take them in the
                // same order and sizes (32 then 16 bytes for AES-256).
                var k = key.GetBytes(managed.KeySize >> 3);
                var iv = key.GetBytes(managed.BlockSize >> 3);
                using (var encryptor = managed.CreateEncryptor(k, iv))
                using (var memStream = new MemoryStream())
                {
                    using (var cryptoStream = new CryptoStream(memStream, encryptor, CryptoStreamMode.Write))
                    using (var writer = new StreamWriter(cryptoStream, Encoding.Unicode))
                    {
                        // The writer is disposed before ToArray so the final padded block is
                        // flushed into the stream.
                        writer.Write(data);
                    }

                    // Base64 so the cipher bytes can sit in a config attribute.
                    return Convert.ToBase64String(memStream.ToArray());
                }
            }
        }

        private string DecyptData(string data)
        {
            // Empty maps to empty, which matches EncryptData writing empty for null or empty
            // input.
            if (string.IsNullOrEmpty(data))
            {
                return string.Empty;
            }

            var key = GenerateKey();
            using (var managed = new AesManaged())
            {
                var k = key.GetBytes(managed.KeySize >> 3);
                var iv = key.GetBytes(managed.BlockSize >> 3);
                using (var decryptor = managed.CreateDecryptor(k, iv))
                using (var memStream = new MemoryStream(Convert.FromBase64String(data)))
                using (var cryptoStream = new CryptoStream(memStream, decryptor, CryptoStreamMode.Read))
                using (var reader = new StreamReader(cryptoStream, Encoding.Unicode))
                {
                    // A wrong password or entropy usually makes this throw a
                    // CryptographicException, which isn't caught here.
                    return reader.ReadToEnd();
                }
            }
        }

        private Configuration GetConfiguration()
        {
            // A fresh read every call, so values written by another instance are seen.
            return ConfigurationManager.OpenMappedExeConfiguration(new ExeConfigurationFileMap { ExeConfigFilename = _fileName }, ConfigurationUserLevel.None);
        }
        #endregion

        #region Constructor

        /// <summary>
        /// Config Settings Helper. Values are stored in the config file next to the executing assembly.
        /// </summary>
        /// <param name="password">Password used for deriving the encryption key</param>
        /// <param name="entropy">Unique ID for derrving a strong key with Rfc2898DeriveBytes class</param>
        public Settings(SecureString password, string entropy)
        {
            _password = password ?? throw new ArgumentNullException(nameof(password));
            if (string.IsNullOrWhiteSpace(entropy))
            {
                // Blank entropy is rejected because it would give a weak salt; Rfc2898DeriveBytes
                // also needs at least 8 bytes of salt.
                throw new ArgumentNullException(nameof(entropy));
            }

            _entropy = Encoding.Unicode.GetBytes(entropy);
            // The file sits next to this DLL, not the host exe, and its name is the DLL path plus
            // .config.
            _fileName = Assembly.GetExecutingAssembly().Location + ConfigExtension;
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Method to Read value
        /// </summary>
        /// <typeparam name="T">Generic Types</typeparam>
        /// <param name="key"> this is account, customer, serialnumber Key / content </param>
        /// <param name="defaultValue"> value returned when the key is missing </param>
        /// <returns>
        /// The stored value, or the default value when the key is missing
        /// </returns>
        /// <example>
        /// Example of how to call this function
        /// example variables
        /// const string CustomerNoKey = "CustomerNo";
        /// const string SerialNoKey = "SerialNo";
        /// 
        /// var customerNo = settings.ReadValue&lt;string&gt;(CustomerNoKey, null);
        /// var serialNo = settings.ReadValue&lt;string&gt;(SerialNoKey, null);
        /// </example>
        public T ReadValue<T>(string key, T defaultValue)
        {
            if (string.IsNullOrWhiteSpace(key))
            {
                throw new ArgumentNullException(nameof(key));
            }

            var config = GetConfiguration();

            var type = typeof(T);
            // The key is matched without regard to case for the missing check, but the lookups
            // below index it by the given key.
            if (!config.AppSettings.Settings.AllKeys.Any(k => k.Equals(key, StringComparison.OrdinalIgnoreCase)))
            {
                return defaultValue;
            }

            T value;
            if (type.IsEnum)
            {
                try
                {
                    // An enum value that fails to parse falls back to the default instead of
                    // throwing.
                    value = (T)Enum.Parse(type, config.AppSettings.Settings[key].Value, true);
                }
                catch
                {
                    value = defaultValue;
                }
            }
            else
            {
                // A non-enum value that fails to convert throws, unlike the enum branch.
                return (T)Convert.ChangeType(config.AppSettings.Settings[key].Value, typeof(T));
            }

            return value;
        }

        /// <summary>
        /// Method to Read encrypted value
        /// </summary>
        /// <typeparam name="T">Generic Types</typeparam>
        /// <param name="key">this is token key / content</param>
        /// <param name="defaultValue">value returned when the key is missing</param>
        /// <returns>The decrypted value, or the default value when the key is missing</returns>
        /// <example>
        /// Example of how to call this function
        /// example var TokenKey = "Token";
        /// 
        /// var token = settings.ReadSecureValue&lt;string&gt;(TokenKey, null);
        /// </example>
        public T ReadSecureValue<T>(string key, T defaultValue)
        {
            if (string.IsNullOrWhiteSpace(key))
            {
                throw new ArgumentNullException(nameof(key));
            }

            var config = GetConfiguration();

            var type = typeof(T);
            if (!config.AppSettings.Settings.AllKeys.Any(k => k.Equals(key, StringComparison.OrdinalIgnoreCase)))
            {
                return defaultValue;
            }

            T value;
            if (type.IsEnum)
            {
                try
                {
                    // Decryption failures in the enum branch are also swallowed and give the
                    // default.
                    value = (T)Enum.Parse(type, DecyptData(config.AppSettings.Settings[key].Value), true);
                }
                catch
                {
                    value = defaultValue;
                }
            }
            else
            {
                return (T)Convert.ChangeType(DecyptData(config.AppSettings.Settings[key].Value), typeof(T));
            }

            return value;
        }

        /// <summary>
        /// Method to write values
        /// </summary>
        /// <param name="key"> this is account, customer, serialnumber Key/content </param>
        /// <param name="value"> value to store </param>
        /// <example>
        /// Example of how to call method to write an null value
        /// example variables
        /// const string CustomerNoKey = "CustomerNo";
        /// const string SerialNoKey = "SerialNo";
        /// 
        /// settings.WriteValue(CustomerNoKey, null);
        /// settings.WriteValue(SerialNoKey, null);
        /// </example>
        public void WriteValue(string key, object value)
        {
            if (string.IsNullOrWhiteSpace(key))
            {
                throw new ArgumentNullException(nameof(key));
            }

            var config = GetConfiguration();
            try
            {
                if (config.AppSettings.Settings.AllKeys.Any(k => k.Equals(key, StringComparison.OrdinalIgnoreCase)))
                {
                    // A null value is stored as null text, which reads back as an empty string,
                    // not as a missing key.
                    config.AppSettings.Settings[key].Value = value == null ? null : value.ToString();
                }
                else
                {
                    config.AppSettings.Settings.Add(key, value == null ? null : value.ToString());
                }
            }
            finally
            {
                // Saves even if setting the value threw, so earlier changes still reach the file.
                config.Save(ConfigurationSaveMode.Modified);
            }
        }

        /// <summary>
        /// Method to write encrypted values
        /// </summary>
        /// <param name="key"> token Key/content</param>
        /// <param name="value"> value to encrypt and store </param>
        /// <example>
        /// Example of how to the method
        /// example var TokenKey = "Token";
        /// 
        /// settings.WriteSecureValue(TokenKey, null);
        /// </example>
        public void WriteSecureValue(string key, object value)
        {
            if (string.IsNullOrWhiteSpace(key))
            {
                throw new ArgumentNullException(nameof(key));
            }

            var config = GetConfiguration();
            try
            {
                if (config.AppSettings.Settings.AllKeys.Any(k => k.Equals(key, StringComparison.OrdinalIgnoreCase)))
                {
                    // Null or empty values are stored as empty text, without encryption.
                    config.AppSettings.Settings[key].Value = EncryptData(value == null ? null : value.ToString());
                }
                else
                {
                    config.AppSettings.Settings.Add(key, EncryptData(value == null ? null : value.ToString()));
                }
            }
            finally
            {
                config.Save(ConfigurationSaveMode.Modified);
            }
        }

        #endregion
    }
}

/*
 * Reports whether the Windows FIPS algorithm policy is on by reading a machine registry value.
 * IsFIPSEnabled picks the key and value name by OS major version. ReadRegistryValue turns the raw
 * value into a bool, defaulting to 0. GetRegistryKey opens the key, preferring the 64-bit registry
 * view on 64-bit systems. Any exception is logged and reported as false.
 */
using System;

using NLog;

namespace PelvaNia.AT_AU.Util
{
    public class FIPSSetting
    {
        public static bool IsFIPSEnabled()
        {
            string strsubkey = "";
            string strvalue = "";
            bool enabled = false;
            // Major versions below 6 keep the flag as a FipsAlgorithmPolicy value directly under
            // Lsa. Later ones use an Enabled value inside a FipsAlgorithmPolicy subkey.
            if (Environment.OSVersion.Version.Major < 6)
            {
                strsubkey = @"SYSTEM\CurrentControlSet\Control\Lsa\";
                strvalue = "FipsAlgorithmPolicy";
            }
            else
            {
                strsubkey = @"SYSTEM\CurrentControlSet\Control\Lsa\FipsAlgorithmPolicy";
                strvalue = "Enabled";
            }
            try
            {
                enabled = ReadRegistryValue(Microsoft.Win32.RegistryHive.LocalMachine, strsubkey, strvalue);
            }
            catch(Exception ex)
            {
                MyOutput.LogException(ex, ReflectionUtil.get_current_method_name());
                enabled = false;
            }
            return enabled;
        }

        private static bool ReadRegistryValue(Microsoft.Win32.RegistryHive reghive, string subkey, string value)
        {
            // Starts at 0 so a missing key or a missing value converts to false.
            var val_data = (object)0;

            Microsoft.Win32.RegistryKey reg_key = GetRegistryKey(reghive, subkey);
            if (reg_key != null)
            {
                val_data = reg_key.GetValue(value, 0);
            }
            // A DWORD converts as nonzero = true, so 1 gives true. A string other than True or
            // False throws FormatException, which IsFIPSEnabled catches and reports as false.
            return Convert.ToBoolean(val_data);
        }

        private static Microsoft.Win32.RegistryKey GetRegistryKey(Microsoft.Win32.RegistryHive reghive, string strsubkey)
        {

            // The 64-bit view is tried first, and the 32-bit view only when the subkey is absent
            // there. Null means neither view has the subkey.
            if (Environment.Is64BitOperatingSystem)
            {
                var baseKey64 = Microsoft.Win32.RegistryKey.OpenBaseKey(reghive, Microsoft.Win32.RegistryView.Registry64);
                if (baseKey64 != null)
                {
                    var key64 = baseKey64.OpenSubKey(strsubkey);
                    if (key64 != null)
                    {
                        return key64;
                    }
                    else
                    {
                        baseKey64.Close();

                        var baseKey32 = Microsoft.Win32.RegistryKey.OpenBaseKey(reghive, Microsoft.Win32.RegistryView.Registry32);
                        if (baseKey32 != null)
                        {
                            var key32 = baseKey32.OpenSubKey(strsubkey);
                            if (key32 != null)
                            {
                                return key32;
                            }
                        }
                    }
                }
            }
            else
            {
                var baseKey32 = Microsoft.Win32.RegistryKey.OpenBaseKey(reghive, Microsoft.Win32.RegistryView.Registry32);
                if (baseKey32 != null)
                {
                    var key32 = baseKey32.OpenSubKey(strsubkey);
                    if (key32 != null)
                    {
                        return key32;
                    }
                }
            }
            return null;
        }
        static readonly Logger logger = LogManager.GetCurrentClassLogger();
    }
}

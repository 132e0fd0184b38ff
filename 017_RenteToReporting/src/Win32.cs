using System;
using System.IO;
using System.Text;

namespace RenteTo.Reporting
{
    /// <summary>
    /// What the Win32 calls of this code do where Windows is not there: an error mode that
    /// changes nothing, and settings read from an .ini file by managed code.
    /// </summary>
    internal static class Win32
    {
        internal static readonly bool OnWindows = Environment.OSVersion.Platform == PlatformID.Win32NT;

        /// <summary>
        /// The value of key in [section] of an .ini file (names without case, the first match, a
        /// pair of quotes around it removed), else the default; cut to size - 1 characters.
        /// </summary>
        internal static int GetPrivateProfileString(string section, string key, string defaultValue, StringBuilder returnedString, int size, string fileName)
        {
            string value = defaultValue ?? string.Empty;
            if (File.Exists(fileName))
            {
                bool inSection = false;
                foreach (string rawLine in File.ReadAllLines(fileName, Encoding.Default))
                {
                    string line = rawLine.Trim();
                    if (line.StartsWith("[") && line.EndsWith("]"))
                    {
                        inSection = line.Substring(1, line.Length - 2).Trim().Equals(section, StringComparison.OrdinalIgnoreCase);
                    }
                    else if (inSection && line.IndexOf('=') > 0 && line.Substring(0, line.IndexOf('=')).Trim().Equals(key, StringComparison.OrdinalIgnoreCase))
                    {
                        value = line.Substring(line.IndexOf('=') + 1).Trim();
                        if (value.Length > 1 && (value[0] == '"' || value[0] == '\'') && value[value.Length - 1] == value[0])
                        {
                            value = value.Substring(1, value.Length - 2);
                        }
                        break;
                    }
                }
            }
            if (value.Length > size - 1)
            {
                value = value.Substring(0, Math.Max(0, size - 1));
            }
            returnedString.Length = 0;
            returnedString.Append(value);
            return value.Length;
        }
    }
}

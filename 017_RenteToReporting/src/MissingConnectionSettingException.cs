/*
 * Reports a missing connection setting, keeping its name both in the message and in Setting; the
 * class is visible to COM under a fixed GUID.
 */
using System;

using System.Runtime.InteropServices;

namespace RenteTo.Reporting
{
    /// <summary>
    /// Represents an exception for a missing connection setting.
    /// </summary>
    [ComVisible(true)]
    [Guid("388AF563-4ABA-445B-9752-8BBA3FB7E2FC")]
    public class MissingConnectionSettingException : Exception
    {
        /// <summary>
        /// For example, "Server" gives the message "Missing connection setting: Server".
        /// </summary>
        public MissingConnectionSettingException(string setting) :
            base("Missing connection setting: " + setting)
        {
            this.Setting = setting;
        }

        public string Setting
        {
            get;
            private set;
        }
    }
}

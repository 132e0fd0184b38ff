using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;

namespace PelvaNia.AT_AU.Util
{
    /// <summary>First plug-in contract: the identity of an installed product and closing it.</summary>
    public interface IManagedProduct
    {
        string ProductId { get; }
        string VersionId { get; }
        string SerialNumber { get; }
        string ClientId { get; }
        string Locale { get; }
        string DisplayName { get; }
        bool IsNotifyOnly { get; }
        bool IsInstalled { get; }
        string[] Executables { get; }
        string CloseProduct();
    }

    /// <summary>Adds the product line, expiry gap, attributes and install actions.</summary>
    public interface IManagedProduct2 : IManagedProduct
    {
        string ProductLineName { get; }
        long ExpiryGap { get; }
        Attribute[] Attributes { get; }
        string PreInstallActions();
        string PostInstallActions();
    }

    /// <summary>Adds subscriptions.</summary>
    public interface IManagedProduct3 : IManagedProduct2
    {
        bool IsSubscription { get; }
        string InvoiceSearchParms { get; }
        DateTime CurrentSubscriptionExpriy { get; }
        string ProcessSubscription(DateTime expirydate);
    }

    /// <summary>Key/value pair a plug-in reports about its product.</summary>
    [Serializable]
    public class Attribute
    {
        public string Key { get; set; }
        public string Value { get; set; }
    }

    /// <summary>Product and serial number that identify an installation to the update service.</summary>
    [Serializable]
    public class SAUData
    {
        public string ProductID { get; set; }
        public string SerialNumber { get; set; }
    }

    /// <summary>One inventory entry: the plug-in file, its product and the updates found for it.</summary>
    [Serializable]
    public class PluginInfo
    {
        [XmlIgnore]
        public FileInfo FileInfo { get; set; }

        /// <summary>FileInfo as stored in Updates.xml.</summary>
        public string FilePath
        {
            get { return FileInfo == null ? null : FileInfo.FullName; }
            set { FileInfo = string.IsNullOrEmpty(value) ? null : new FileInfo(value); }
        }

        public DateTime LastUpdate { get; set; }
        public ManagedProductInfo ManagedProductInfo { get; set; }
        public List<SoftwareUpdate> SoftwareUpdates { get; set; } = new List<SoftwareUpdate>();
    }

    public class ManagedProductInfoEventArgs : EventArgs
    {
        public ManagedProductInfo ManagedProductInfo { get; set; }
    }

    /// <summary>Download folder and the global download action.</summary>
    [Serializable]
    public class SAU_Download
    {
        public enum dnActions { GlobalOverride = 0, Default = 1, DownloadOnly = 2, NotifyOnly = 3 }

        private string m_directory = string.Empty;
        public string directory
        {
            get
            {
                if (string.IsNullOrEmpty(m_directory))
                    m_directory = SAU_Environment.GetAppStoragePath("Downloads");
                return m_directory;
            }
            set { m_directory = value; }
        }

        public dnActions actions { get; set; } = dnActions.Default;
    }

    /// <summary>Recipient lists for each kind of notification mail.</summary>
    [Serializable]
    public class SAU_EmailNotification
    {
        public string available { get; set; } = string.Empty;
        public string downloaded { get; set; } = string.Empty;
        public string installed { get; set; } = string.Empty;
        public string invoicesavailable { get; set; } = string.Empty;
    }

    /// <summary>
    /// The client's settings, kept as SAU_Environment.xml in app storage, shared by the service,
    /// the console and the tray icon.
    /// </summary>
    [Serializable]
    public class SAU_Environment
    {
        private const string FILENAME = "SAU_Environment.xml";

        /// <summary>Folder all settings and caches live in.</summary>
        internal static string StorageFolder = Path.Combine(
            Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "PelvaNia", "AT_AU");

        public SAU_Schedule schedule = new SAU_Schedule();
        public SAU_Timeout timeout = new SAU_Timeout();
        public SAU_Download download = new SAU_Download();
        public SAU_SMTP smtp = new SAU_SMTP();
        public SAU_Proxy proxy = new SAU_Proxy();
        public SAU_EmailNotification emailnotification = new SAU_EmailNotification();

        public SAU_Environment() { }

        /// <summary>Loads the stored settings; isAdmin callers may change and store them.</summary>
        public SAU_Environment(bool isAdmin)
        {
            ReadMe();
        }

        public static string GetAppStoragePath(string filename)
        {
            if (!Directory.Exists(StorageFolder))
                Directory.CreateDirectory(StorageFolder);
            return Path.Combine(StorageFolder, filename);
        }

        public bool StoreMe()
        {
            try
            {
                using (StreamWriter w = new StreamWriter(GetAppStoragePath(FILENAME), false))
                    new XmlSerializer(typeof(SAU_Environment)).Serialize(w, this);
                return true;
            }
            catch (Exception e)
            {
                MyOutput.LogException(e, ReflectionUtil.get_current_method_name());
                return false;
            }
        }

        public bool ReadMe()
        {
            string path = GetAppStoragePath(FILENAME);
            if (!File.Exists(path))
                return false;
            try
            {
                SAU_Environment stored;
                using (StreamReader r = new StreamReader(path))
                    stored = (SAU_Environment)new XmlSerializer(typeof(SAU_Environment)).Deserialize(r);
                schedule = stored.schedule; timeout = stored.timeout; download = stored.download;
                smtp = stored.smtp; proxy = stored.proxy; emailnotification = stored.emailnotification;
                return true;
            }
            catch (Exception e)
            {
                MyOutput.LogException(e, ReflectionUtil.get_current_method_name());
                return false;
            }
        }
    }
}

using System;
using System.ComponentModel;
using System.IO;
using System.Xml.Serialization;
using PelvaNia.AT_AU.Util;

namespace PelvaNia.AT_AU.Console
{
    /// <summary>
    /// The update history, kept as History.xml in app storage: one entry per download attempt.
    /// </summary>
    public class HistoryStorage
    {
        private const string FILENAME = "History.xml";
        public BindingList<HistoryEntry> HistoryList = new BindingList<HistoryEntry>();

        public HistoryStorage()
        {
            ReadMe();
        }

        /// <summary>A missing file leaves the list as it is and returns false; so does a file that can't be read.</summary>
        public bool ReadMe()
        {
            string path = SAU_Environment.GetAppStoragePath(FILENAME);
            if (!File.Exists(path))
                return false;
            try
            {
                using (StreamReader r = new StreamReader(path))
                    HistoryList = (BindingList<HistoryEntry>)new XmlSerializer(typeof(BindingList<HistoryEntry>)).Deserialize(r);
                return true;
            }
            catch (Exception e)
            {
                MyOutput.LogException(e, ReflectionUtil.get_current_method_name());
                return false;
            }
        }

        public bool StoreMe()
        {
            try
            {
                using (StreamWriter w = new StreamWriter(SAU_Environment.GetAppStoragePath(FILENAME), false))
                    new XmlSerializer(typeof(BindingList<HistoryEntry>)).Serialize(w, HistoryList);
                return true;
            }
            catch (Exception e)
            {
                MyOutput.LogException(e, ReflectionUtil.get_current_method_name());
                return false;
            }
        }
    }

    /// <summary>One download attempt; DownloadComplete is empty where no download took place.</summary>
    [Serializable]
    public class HistoryEntry
    {
        public HistoryEntry() { }

        public HistoryEntry(string productName, string updateName, string versionId, bool? downloadComplete)
        {
            TimeStamp = DateTime.Now;
            ProductName = productName;
            UpdateName = updateName;
            VersionId = versionId;
            DownloadComplete = downloadComplete;
        }

        public DateTime TimeStamp { get; set; }
        public string ProductName { get; set; }
        public string UpdateName { get; set; }
        public string VersionId { get; set; }
        public bool? DownloadComplete { get; set; }
    }
}

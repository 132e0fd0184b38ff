/*
 * Holds timeout, buffer, message size and retry settings, plus a nested reader quota element, each
 * falling back to its DefaultValue when the attribute is absent. The section's typed properties
 * all go through the private indexer, which caches a value the first time it is read or set. A
 * value set in code therefore wins over the file value for later reads, even when the section is
 * read-only and the base keeps its own value. ReaderQuotaElement reads and writes the base element
 * directly, with no cache.
 */
using System.Collections.Generic;
using System.Configuration;

namespace Sage.Sync.Meldevik.Configuration {
    public class MeldevikSyncConfiguration : ConfigurationSection {

        #region Private fields

        /// <summary>
        /// Keyed by property name. Once a name is in here, the base section is no longer consulted
        /// for it, so a later change made to the base directly is not seen through these
        /// properties.
        /// </summary>
        private Dictionary<string, object> _settingsCache = new Dictionary<string, object>();

        #endregion

        /// <summary>
        /// A value set here is read back from _settingsCache; any other read goes to the base
        /// section and is recorded there. A section read from the config file is read-only, so
        /// only a writable one takes the value as well.
        /// </summary>
        private object this[string valueName] {
            get {
                object value;
                // Only a miss reaches base; the boxed value from base is stored so the property's
                // cast runs on the same object each time.
                if (!_settingsCache.TryGetValue(valueName, out value)) {
                    value = base[valueName];
                    _settingsCache[valueName] = value;
                }
                return value;
            }
            set {
                // The base indexer throws on a read-only element, so without this check a setter
                // on a section loaded from file would fail.
                if (!IsReadOnly())
                    base[valueName] = value;
                // Updated even when base was skipped, so reads through this class return the new
                // value while the base section keeps the file value.
                _settingsCache[valueName] = value;
            }
        }

        #region Properties
        /// <summary>
        /// DefaultValue is given as a string; the framework converts it to the property's int type,
        /// so the (int) cast on the boxed value succeeds.
        /// </summary>
        [ConfigurationProperty("CloseTimeout", DefaultValue = "60", IsRequired = false)]
        public int CloseTimeout {
            get { return (int)this["CloseTimeout"]; }
            set { this["CloseTimeout"] = value; }
        }

        [ConfigurationProperty("OpenTimeout", DefaultValue = "60", IsRequired = false)]
        public int OpenTimeout {
            get { return (int)this["OpenTimeout"]; }
            set { this["OpenTimeout"] = value; }
        }

        [ConfigurationProperty("ReceiveTimeout", DefaultValue = "600", IsRequired = false)]
        public int ReceiveTimeout {
            get { return (int)this["ReceiveTimeout"]; }
            set { this["ReceiveTimeout"] = value; }
        }

        [ConfigurationProperty("SendTimeout", DefaultValue = "600", IsRequired = false)]
        public int SendTimeout {
            get { return (int)this["SendTimeout"]; }
            set { this["SendTimeout"] = value; }
        }

        [ConfigurationProperty("MaxBufferSize", DefaultValue = "524288", IsRequired = false)]
        public int MaxBufferSize {
            get { return (int)this["MaxBufferSize"]; }
            set { this["MaxBufferSize"] = value; }
        }

        [ConfigurationProperty("MaxBufferPoolSize", DefaultValue = "524288", IsRequired = false)]
        public int MaxBufferPoolSize {
            get { return (int)this["MaxBufferPoolSize"]; }
            set { this["MaxBufferPoolSize"] = value; }
        }

        /// <summary>
        /// 2147483647 is int.MaxValue, so by default the size is capped only by what an int can
        /// hold.
        /// </summary>
        [ConfigurationProperty("MaxReceivedMessageSize", DefaultValue = "2147483647", IsRequired = false)]
        public int MaxReceivedMessageSize {
            get { return (int)this["MaxReceivedMessageSize"]; }
            set { this["MaxReceivedMessageSize"] = value; }
        }

        /// <summary>
        /// The named argument is the same as passing the name positionally as in the other
        /// properties.
        /// </summary>
        [ConfigurationProperty(name: "MaxRetry", DefaultValue = "5", IsRequired = false)]
        public int MaxRetry {
            get { return (int)this["MaxRetry"]; }
            set { this["MaxRetry"] = value; }
        }

        [ConfigurationProperty("RetryDelayMilliseconds", DefaultValue = "500", IsRequired = false)]
        public int RetryDelayMilliseconds {
            get { return (int)this["RetryDelayMilliseconds"]; }
            set { this["RetryDelayMilliseconds"] = value; }
        }

        /// <summary>
        /// With no DefaultValue, an absent element still yields a ReaderQuotaElement holding its
        /// own defaults; after the first read the cache returns that same instance.
        /// </summary>
        [ConfigurationProperty("ReaderQuota")]
        public ReaderQuotaElement ReaderQuota {
            get { return (ReaderQuotaElement)this["ReaderQuota"]; }
            set { this["ReaderQuota"] = value; }
        }
        #endregion
    }


    /// <summary>
    /// Unlike the section, every get and set goes straight to base, so setting a value on a
    /// read-only element throws.
    /// </summary>
    public class ReaderQuotaElement : ConfigurationElement
    {
        #region Properties
        [ConfigurationProperty("MaxDepth", DefaultValue = "32", IsRequired = false)]
        public int MaxDepth {
            get { return (int)base["MaxDepth"]; }
            set { base["MaxDepth"] = value; }
        }

        /// <summary>
        /// Defaults to int.MaxValue, leaving string content length effectively unlimited.
        /// </summary>
        [ConfigurationProperty("MaxStringContentLength", DefaultValue = "2147483647", IsRequired = false)]
        public int MaxStringContentLength {
            get { return (int)base["MaxStringContentLength"]; }
            set { base["MaxStringContentLength"] = value; }
        }

        [ConfigurationProperty("MaxArrayLength", DefaultValue = "16384", IsRequired = false)]
        public int MaxArrayLength {
            get { return (int)base["MaxArrayLength"]; }
            set { base["MaxArrayLength"] = value; }
        }

        [ConfigurationProperty("MaxBytesPerRead", DefaultValue = "4096", IsRequired = false)]
        public int MaxBytesPerRead {
            get { return (int)base["MaxBytesPerRead"]; }
            set { base["MaxBytesPerRead"] = value; }
        }

        [ConfigurationProperty("MaxNameTableCharCount", DefaultValue = "16384", IsRequired = false)]
        public int MaxNameTableCharCount {
            get { return (int)base["MaxNameTableCharCount"]; }
            set { base["MaxNameTableCharCount"] = value; }
        }

    }
        #endregion
}

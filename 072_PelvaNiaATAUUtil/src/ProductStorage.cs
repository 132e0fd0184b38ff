/*
 * A serializable key/value pair that ties a string key to a PluginInfo. The parameterless
 * constructor gives an empty key and a null value for serializers that need one.
 */
using System;

namespace PelvaNia.AT_AU.Util
{
    [Serializable]
    public class ProductStorage
    {
        public string Key;
        public PluginInfo Value;

        public ProductStorage()
        {
            Key = string.Empty;
            Value = null;
        }

        public ProductStorage(string key, PluginInfo value)
        {
            this.Key = key;
            this.Value = value;
        }

    }
}

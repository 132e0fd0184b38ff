using System;
using System.Collections.Generic;
using Newtonsoft.Json;

namespace Sage.WebAuthenticationBroker.Utility
{
    /// <summary>
    /// A collection class intended for storage of hierarchical structured data.
    /// </summary>
    public class NameValueBag : Dictionary<string, object>
    {
        /// <summary>
        /// Class constructor
        /// </summary>
        public NameValueBag() : base(StringComparer.OrdinalIgnoreCase)
        { }

        /// <summary>
        /// Gets the JSON formatting for the string representation of the collection.
        /// </summary>
        public Formatting Format { get; set; }

        /// <summary>
        /// Gets the object associated with the queried key or null when not found.
        /// </summary>
        /// <param name="key">The key to search for.</param>
        /// <returns>The object associated with key or null.</returns>
        public object Get(string key)
        {
            // Lookup ignores case. A missing key and a key stored with null both return null.
            return ContainsKey(key) ? this[key] : null;
        }

        /// <summary>
        /// Loads a serialized string into the collection.
        /// </summary>
        /// <param name="value">The string to deserialize.</param>
        public void FromString(string value)
        {
            // Clearing first drops the old content even when the input is empty or the parse
            // throws.
            Clear();

            if (string.IsNullOrWhiteSpace(value) == true)
            {
                return;
            }

            // Nested JSON objects and arrays come back as Newtonsoft JObject and JArray tokens,
            // not as NameValueBag instances.
            Dictionary<string, object> parts = JsonConvert.DeserializeObject<Dictionary<string, object>>(value);

            foreach (KeyValuePair<string, object> part in parts)
            {
                // The bag ignores key case, so two keys that differ only in case throw
                // ArgumentException on Add.
                Add(part.Key, part.Value);
            }
        }

        /// <summary>
        /// Loads a Dictionary into the collection.
        /// </summary>
        /// <param name="value">The Dictionary to load.</param>
        public void Load(Dictionary<string, object> value)
        {
            // Clearing first means a null argument leaves the bag empty.
            Clear();

            if (value == null)
            {
                return;
            }

            foreach (KeyValuePair<string, object> part in value)
            {
                Add(part.Key, part.Value);
            }
        }

        /// <summary>
        /// Returns the serialized JSON implementation of the collection.
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            // Format defaults to Formatting.None, which writes single-line JSON.
            return JsonConvert.SerializeObject(this, Format);
        }

        /// <summary>
        /// Updates a the collection's entry, or add if it doesn't exist.
        /// </summary>
        /// <param name="key">The key to search for.</param>
        /// <param name="value">The new value.</param>
        public void Update(string key, object value)
        {
            if (ContainsKey(key) == true)
            {
                this[key] = value;
            }
            else
            {
                Add(key, value);
            }
        }
    }
}

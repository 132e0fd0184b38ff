// Stands in for the report engine's common object model: property bags, string lists, locales,
// and the copy that every Clone of the stand-in's design objects makes.
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;

namespace CrystalDecisions.ReportAppServer.CommonObjectModel
{
    public enum CeLocale { ceLocaleUserDefault = 1024 }

    [Serializable]
    public class Strings : List<string> { }

    /// <summary>Named values, names compared without case.</summary>
    [Serializable]
    public class PropertyBag
    {
        private readonly List<KeyValuePair<string, object>> _items = new List<KeyValuePair<string, object>>();

        private int IndexOf(string name)
        {
            return _items.FindIndex(i => string.Equals(i.Key, name, StringComparison.OrdinalIgnoreCase));
        }

        public void Add(string name, object value)
        {
            int i = IndexOf(name);
            if (i >= 0) _items[i] = new KeyValuePair<string, object>(name, value);
            else _items.Add(new KeyValuePair<string, object>(name, value));
        }

        public bool Contains(string name) { return IndexOf(name) >= 0; }

        public object get_ObjectValue(string name)
        {
            int i = IndexOf(name);
            return i < 0 ? null : _items[i].Value;
        }

        public string get_StringValue(string name)
        {
            object value = get_ObjectValue(name);
            return value == null ? null : value.ToString();
        }
    }

    [Serializable]
    public class PropertyBagClass : PropertyBag { }

    /// <summary>A deep copy of a design object, as Clone(true) gives it.</summary>
    public static class DesignCopy
    {
        public static T Of<T>(T value)
        {
            if (value == null) return value;
            var formatter = new BinaryFormatter();
            using (var stream = new MemoryStream())
            {
                formatter.Serialize(stream, value);
                stream.Position = 0;
                return (T)formatter.Deserialize(stream);
            }
        }
    }
}

/*
 * Converts objects to and from XML text with XmlSerializer, keeping one serializer per type in a
 * static cache shared by all threads. Serialize writes compact XML with no declaration,
 * indentation or namespace attributes, and Deserialize reads such text back into the requested
 * type.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Xml.Serialization;

namespace Sage.Sync.Meldevik.Helpers
{
    internal static class SerializationHelper
    {
        /// <summary>
        /// Building an XmlSerializer is costly, so instances are reused; the dictionary also serves
        /// as the lock object.
        /// </summary>
        private static Dictionary<Type, XmlSerializer> s_Serializers = new Dictionary<Type, XmlSerializer>();

        private static XmlSerializer GetSerializer(Type datatype)
        {
            XmlSerializer serializer = null;
            // The lock covers both the lookup and the insert, so two threads asking for a new type
            // cannot both add it.
            lock (s_Serializers)
            {
                // if not an already keyed type then make it, otherwise return the cached one.
                if (!s_Serializers.ContainsKey(datatype))
                {
                    serializer = new XmlSerializer(datatype);
                    s_Serializers.Add(datatype, serializer);
                }
                else
                    serializer = s_Serializers[datatype];
            }
            return serializer;
        }

        public static T Deserialize<T>(string data) where T : class
        {
            T instance = default(T);
            using (StringReader reader = new StringReader(data))
                instance = GetSerializer(typeof(T)).Deserialize(reader) as T;
            return instance;
        }

        public static String Serialize<T>(T data) where T : class
        {
            string rv = string.Empty;

            using (StringWriter stringWriter = new StringWriter())
            {
                // ConformanceLevel.Auto allows a fragment to be written, and Indent false keeps
                // the output on one line.
                using (XmlWriter writer = XmlWriter.Create(stringWriter, new XmlWriterSettings() { OmitXmlDeclaration = true, ConformanceLevel = ConformanceLevel.Auto, Indent = false }))
                {
                    XmlSerializerNamespaces namespaces = new XmlSerializerNamespaces();
                    // Mapping the empty prefix to the empty namespace stops the default xsi and
                    // xsd declarations from appearing on the root element.
                    namespaces.Add(String.Empty, String.Empty);
                    GetSerializer(typeof(T)).Serialize(writer, data, namespaces);
                }
                rv = stringWriter.ToString();
            }
            return rv;
        }
    }
}

/*
 * Holds the version and ordered name/value pairs that XmlSerializer writes as the
 * environment-fields XML. Callers append pairs with AddField. The serializer reads Version and a
 * snapshot array of the pairs, writing each pair as an EnvironmentField element with Name and
 * Value children.
 */
using System;
using System.Xml.Serialization;
using System.Xml;
using System.Collections.Generic;

namespace Sage.PEP.Environment
{
    public class PEPNameValuePair
    {
        private string m_name = string.Empty;
        private string m_value = string.Empty;
        /// <summary>
        /// Parameterless constructor, which XmlSerializer needs to create instances.
        /// </summary>
        public PEPNameValuePair() { }
        public PEPNameValuePair(string name, string value)
        {
            Name = name;
            Value = value;
        }

        public string Name
        {
            get { return m_name; }
            set { m_name = value; }
        }

        public string Value
        {
            get { return m_value; }
            set { m_value = value; }
        }
    }

    public class PEPEnvFieldsData
    {
        /// <summary>
        /// The empty setters make these properties read/write, which XmlSerializer requires before
        /// it will write them. Values assigned to them are discarded.
        /// </summary>
        public string Version { 
            get { return m_version; } 
            set { } 
        }
        [XmlElement("EnvironmentField")]
        public PEPNameValuePair [] EnvironmentFields
        { 
            get { return m_fields.ToArray(); } 
            set { } 
        }
        public void AddField(string key, string valueString)
        {
            m_fields.Add(new PEPNameValuePair (key, valueString));
        }

        private List<PEPNameValuePair> m_fields = new List<PEPNameValuePair>();
        private string m_version = "1.0.0.0";

        public PEPEnvFieldsData() { }
    }
}

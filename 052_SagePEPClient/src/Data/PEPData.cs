using System;
using System.Collections;
using System.Xml.Serialization;
using System.IO;
using System.Net.NetworkInformation;
using System.Management;
using Microsoft.Win32;

namespace Sage.PEP.Client.Data
{
    /// <summary>
    /// The PEPData class is used to interact with PEP.
    /// The class takes info from the application, gets environment fields
    /// and serializes them into a XML string
    /// </summary>
    public class PEPData
    {
        /// <summary>
        /// Machine ID
        /// </summary>
        private static string s_machineID = string.Empty;

        /// <summary>
        /// Maximum length of a PEP tag
        /// </summary>
        private const int MAX_TAG_LENGTH = 500;

        /// <summary>
        /// PEPData default constructor
        /// </summary>
        public PEPData()
        {
            // Reset does not touch ApplicationID, so it is set here to keep it from staying null.
            ApplicationID = String.Empty;
            // Reset leaves the tags and environment fields as empty strings rather than null.
            Reset();
        }

        /// <summary>
        /// Get the MAC address for this machine
        /// </summary>
        /// <returns></returns>
        private static string GetMACAddress()
        {
            string retVal = string.Empty;
            try
            {
                // Only the first IP-enabled adapter WMI returns is used, so the result depends on
                // WMI's ordering.
                using (ManagementObjectSearcher searcher = new ManagementObjectSearcher("SELECT * FROM Win32_NetworkAdapterConfiguration WHERE IPEnabled = 'True'"))
                {
                    foreach (ManagementObject mo in searcher.Get())
                    {
                        // A null MacAddress throws here; that is logged below and an empty string
                        // is returned.
                        retVal = mo["MacAddress"].ToString();
                        // For example, "00:1A:2B:3C:4D:5E" becomes "001A2B3C4D5E".
                        retVal = retVal.Replace(":", "");
                        break;
                    }
                }
            }
            catch (Exception ex)
            {
                Sage.PEP.Logging.PEPLogger.LogError("PEPData", "Could not obtain MAC Address: " + ex.Message);
            }
            return retVal;
        }

        /// <summary>
        /// Get thie MachineID
        /// The Machine ID consists of a hardware unique ID, or a MAC address,
        /// or a random GUID.
        /// </summary>
        /// <returns>A GUID that identifies the machine that the program is running on</returns>
        private static string GetMachineID()
        {
            // The ID is cached in a static for the life of the process and shared by every PEPData
            // instance.
            if (!String.IsNullOrEmpty(s_machineID))
            {
                return s_machineID;
            }

            string id = string.Empty;

            // First we try to get the UUID
            // NOTE: this is not supported on Win98 or NT, but the authentication
            // service only supports WinXP, Windows Server 2003, Vista and Windows Server 2008
            // Hence the call to get the UUID will work on all systems on which it's necessary to work
            try
            {
                // Any WMI failure is swallowed so the MAC and random fallbacks still run.
                SelectQuery wmiQuery = new SelectQuery("Win32_ComputerSystemProduct");
                using (ManagementObjectSearcher searcher = new ManagementObjectSearcher(wmiQuery))
                {
                    foreach (ManagementObject wmiObj in searcher.Get())
                    {
                        // A null uuid leaves id null, which the empty check below treats as
                        // missing.
                        id = (string)wmiObj["uuid"];
                        break;
                    }
                }
            }
            catch (Exception) { }

            // Second we'll try to use a MAC address
            if (String.IsNullOrEmpty(id))
            {
                // The MAC lookup runs only when no UUID was found.
                string mac = GetMACAddress();
                if (String.IsNullOrEmpty(mac))
                {
                    // All else failed, create a GUID
                    id = Guid.NewGuid().ToString();
                }
                else
                {
                    // This pads the MAC into GUID layout. MAC 001A2B3C4D5E gives
                    // "00000000-0000-0000-0000-001A2B3C4D5E".
                    id = "00000000-0000-0000-0000-" + mac;
                }
            }

            // Whichever source produced the ID, it is cached. A random GUID therefore stays stable
            // only within this process.
            s_machineID = id;
            return s_machineID;
        }

        /// <summary>
        /// Reset the PEPData object
        /// </summary>
        public void Reset()
        {
            Tag1 = String.Empty;
            Tag2 = String.Empty;
            SystemEnvironmentFields = String.Empty;

            // The lists are cleared in place, so references already returned by ApplicationData
            // and CustomEnvironmentFields see the change.
            m_applicationData.Clear();
            m_customEnvironmentFields.Clear();
        }

        /// <summary>
        /// Add an application data field
        /// </summary>
        public void AddApplicationDataField(string key, string value)
        {
            // Duplicate keys and null values are accepted and kept in insertion order.
            PEPNameValuePair pair = new PEPNameValuePair(key, value);
            m_applicationData.Add(pair);
        }

        /// <summary>
        /// Add a CustomEnvironmentFields
        /// </summary>
        public void AddCustomEnvironmentField(string key, string value)
        {
            PEPNameValuePair pair = new PEPNameValuePair(key, value);
            m_customEnvironmentFields.Add(pair);
        }

        /// <summary>
        /// Set the custom environment fields as arrays
        /// </summary>
        public void SetCustomEnvironmentFields(string[] keys, string[] values)
        {
            // Both arrays must be non-null. A length mismatch throws before Clear, so the existing
            // fields survive.
            if (keys.Length != values.Length)
            {
                throw new InvalidDataException("Key array length does not match value array length");
            }

            // This replaces all custom fields, unlike AddCustomEnvironmentField, which appends.
            m_customEnvironmentFields.Clear();
            int count = keys.Length;
            for (int i = 0; i < count; i++)
            {
                PEPNameValuePair pair = new PEPNameValuePair(keys[i], values[i]);
                m_customEnvironmentFields.Add(pair);
            }
        }

        /// <summary>
        /// XmlSerializer needs the parameterless constructor and the settable properties to read
        /// and write pairs.
        /// </summary>
        public class PEPNameValuePair
        {
            private string m_name = string.Empty;
            private string m_value = string.Empty;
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

        /// <summary>
        /// PEP data version
        /// </summary>
        public string PEPDataVersion
        {
            get { return m_version; }
            set { m_version = value; }
        }

        /// <summary>
        /// Machine ID
        /// </summary>
        public string MachineID
        {
            get
            {
                // When collection is off, Guid.Empty is reported and no WMI query is made.
                if (CollectMachineID)
                {
                    return GetMachineID();
                }
                else
                {
                    return Guid.Empty.ToString();
                }
            }
            // The setter exists so XmlSerializer includes MachineID, which it does only for
            // read/write properties. Assigned values are discarded.
            set { }
        }

        /// <summary>
        /// Applcation Id
        /// </summary>
        public string ApplicationID
        {
            get { return m_applicationID; }
            set { m_applicationID = value; }
        }

        /// <summary>
        /// User provided Tag1
        /// </summary>
        public string Tag1
        {
            get { return m_tag1; }
            set
            {
                // value must be non-null. 500 characters is accepted and 501 throws.
                if (value.Length > MAX_TAG_LENGTH)
                {
                    throw new InvalidDataException("Tag maximum length is " + MAX_TAG_LENGTH);
                }
                m_tag1 = value;
            }
        }

        /// <summary>
        /// User provided Tag2
        /// </summary>
        public string Tag2
        {
            get { return m_tag2; }
            set
            {
                if (value.Length > MAX_TAG_LENGTH)
                {
                    throw new InvalidDataException("Tag maximum length is " + MAX_TAG_LENGTH);
                }
                m_tag2 = value;
            }
        }

        /// <summary>
        /// System environment fields
        /// </summary>
        public string SystemEnvironmentFields
        {
            get
            {
                // Every read, including the one made during serialisation, re-queries the
                // environment fields and overwrites any value set through the setter. If the
                // interface is null, the last stored value is returned.
                if (CollectEnvironmentFields)
                {
                    Sage.PEP.Environment.Interface.IPEPEnvironmentFields envInterface = PEPDynamicEnvFields.EnvironmentFieldInterface;
                    if (envInterface != null)
                    {
                        m_environmentFields = envInterface.GetEnvironmentFields(ApplicationID, m_systemTimeout);
                    }
                }
                return m_environmentFields;
            }
            set { m_environmentFields = value; }
        }

        /// <summary>
        /// Custom environment fields
        /// </summary>
        [XmlArray("CustomEnvironmentFields")]
        [XmlArrayItem("EnvironmentField", typeof(PEPNameValuePair))]
        public ArrayList CustomEnvironmentFields
        {
            // There is no setter, so deserialisation adds items to this existing list.
            get { return m_customEnvironmentFields; }
        }

        /// <summary>
        /// Application data fields
        /// </summary>
        [XmlArrayItem("ApplicationDataField", typeof(PEPNameValuePair))]
        [XmlArray("ApplicationData")]
        public ArrayList ApplicationData
        {
            get { return m_applicationData; }
        }

        /// <summary>
        /// System timeout
        /// </summary>
        [XmlIgnore]
        public int SystemTimeout
        {
            get { return m_systemTimeout; }
            set { m_systemTimeout = value; }
        }
        /// <summary>
        /// Collect environment fields flag
        /// </summary>
        [XmlIgnore]
        public bool CollectEnvironmentFields
        {
            get { return m_collectEnvironmentFields; }
            set { m_collectEnvironmentFields = value; }
        }
        /// <summary>
        /// Collect machine ID flag
        /// </summary>
        [XmlIgnore]
        public bool CollectMachineID
        {
            get { return m_collectMachineID; }
            set { m_collectMachineID = value; }
        }

        /// <summary>
        /// PEPData fields
        /// </summary>
        private string m_version = "1.0.0.0";
        private string m_applicationID;
        private string m_tag1;
        private string m_tag2;
        private string m_environmentFields;
        private ArrayList m_applicationData = new ArrayList();
        private ArrayList m_customEnvironmentFields = new ArrayList();

        /// <summary>
        /// This is passed unchanged to GetEnvironmentFields.
        /// </summary>
        private int m_systemTimeout = -1;
        private bool m_collectMachineID = true;
        private bool m_collectEnvironmentFields = true;
    }
}

/*
 * Holds the update service address and saves or loads it as XML in the app storage path, the same
 * way the install settings class does. The property never returns an empty address: a null or
 * empty value is replaced by the built-in default on read. A stored empty value therefore loads as
 * the default.
 */
using System;
using System.IO;
using System.Xml.Serialization;

using NLog;

namespace PelvaNia.AT_AU.Util
{
    public class SAU_UpdateService
    {
        static readonly Logger logger = LogManager.GetCurrentClassLogger();

        private const string FILENAME = "SAU_UpdateService.xml";

        #region private member variables

        private string m_updateserviceuri = "https://update.example/au/services/UpdateService";
        #endregion

        public SAU_UpdateService() { }
        /// <summary>
        /// new SAU_UpdateService() binds to the parameterless constructor, so the saved file is
        /// read only when true is passed explicitly.
        /// </summary>
        public SAU_UpdateService(bool bLoad = false) 
        {
            if (bLoad)
                this.ReadMe();
        }

        public string updateserviceuri
        {
            get 
            {
                if (String.IsNullOrEmpty(m_updateserviceuri))
                    m_updateserviceuri = "https://update.example/au/services/UpdateService";
                return m_updateserviceuri; 
            }
            set { m_updateserviceuri = value; }
        }

        private void CopyMe(SAU_UpdateService obj)
        {
            // Goes through the getter and the setter, so the default replacement also applies to
            // copied values.
            this.updateserviceuri = obj.updateserviceuri;
        }

        public bool StoreMe()
        {
            MyOutput.LogBegin(ReflectionUtil.get_current_method_name());
            StreamWriter myWriter = null;
            bool success = false;
            try
            {
                XmlSerializer mySerializer = new XmlSerializer(typeof(SAU_UpdateService));
                myWriter = new StreamWriter(SAU_Environment.GetAppStoragePath(FILENAME), false); 
                mySerializer.Serialize(myWriter, this);
                success = true;
            }
            catch (Exception e)
            {
                MyOutput.LogException(e, ReflectionUtil.get_current_method_name());
            }
            finally
            {
                if (myWriter != null)
                    myWriter.Close();
            }
            MyOutput.LogEnd(ReflectionUtil.get_current_method_name(), String.Format("saved = {0}", success));
            return success;
        }

        /// <summary>
        /// Unlike StoreMe, ReadMe has no catch: file and deserialization errors reach the caller,
        /// while finally still closes the reader. A missing file returns false with the address
        /// unchanged.
        /// </summary>
        public bool ReadMe()
        {
            XmlSerializer mySerializer = null;
            StreamReader myReader = null;
            bool success = false;
            try
            {
                string fpath = SAU_Environment.GetAppStoragePath(FILENAME);
                if (File.Exists(fpath))
                {
                    mySerializer = new XmlSerializer(typeof(SAU_UpdateService));
                    myReader = new StreamReader(fpath);
                    CopyMe((SAU_UpdateService)mySerializer.Deserialize(myReader));
                    success = true;
                }
            }
            finally
            {
                if (myReader != null)
                    myReader.Close();
            }
            return success;
        }

    }
}

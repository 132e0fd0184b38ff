/*
 * Keeps three install settings and saves them as XML in a file under the app storage path. The
 * valued constructor saves at once, and StoreMe overwrites the whole file with the current values.
 * ReadMe loads the file into this instance, and DeleteMe and IExist act on the same file. Save and
 * load errors are logged and reported as false.
 */
using System;
using System.IO;
using System.Xml.Serialization;

using NLog;

namespace PelvaNia.AT_AU.Util
{
    public class SAU_InstallParms
    {
        static readonly Logger logger = LogManager.GetCurrentClassLogger();

        private  const string FILENAME = "SAU_InstallParms.xml";
        
        /// <summary>
        /// XmlSerializer needs this public parameterless constructor to rebuild the object.
        /// </summary>
        public SAU_InstallParms() { }
        public SAU_InstallParms(string tcmdline, string tgoString, bool tselfupdate) 
        {
            this.cmdline = tcmdline;
            this.gostring = tgoString;
            this.selfupdate = tselfupdate;
            // Constructing with values overwrites any saved file, and the save result is not kept.
            this.StoreMe();
        }

        public string cmdline { get; set; }
        public string gostring { get; set; }
        public bool selfupdate { get; set; }

        private void CopyMe(SAU_InstallParms obj)
        {
            this.cmdline = obj.cmdline;
            this.gostring = obj.gostring;
            this.selfupdate = obj.selfupdate;
        }

        public bool StoreMe()
        {
            MyOutput.LogBegin(ReflectionUtil.get_current_method_name());
            StreamWriter myWriter = null;
            bool success = false;
            try
            {
                XmlSerializer mySerializer = new XmlSerializer(typeof(SAU_InstallParms));
                // false replaces the file instead of appending to it.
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
            MyOutput.LogEnd(ReflectionUtil.get_current_method_name(),  String.Format("saved = {0}",  success));
            return success;
        }

        public bool ReadMe()
        {
            XmlSerializer mySerializer = null;
            StreamReader myReader = null;
            bool success = false;
            try
            {
                string fpath = SAU_Environment.GetAppStoragePath(FILENAME);
                // With no file, ReadMe returns false and leaves the properties unchanged.
                if (File.Exists(fpath))
                {
                    mySerializer = new XmlSerializer(typeof(SAU_InstallParms));
                    myReader = new StreamReader(fpath);
                    // Deserialize builds a separate object, so CopyMe copies its three properties
                    // onto this one.
                    CopyMe((SAU_InstallParms)mySerializer.Deserialize(myReader));
                    success = true;
                }
            }
            catch (Exception e)
            {
                MyOutput.LogException(e, ReflectionUtil.get_current_method_name());
            }
            finally
            {
                if (myReader != null)
                    myReader.Close();
            }
            return success;
        }

        public bool DeleteMe()
        {
            bool success = false;
            string fpath = SAU_Environment.GetAppStoragePath(FILENAME);
            if (File.Exists(fpath))
            {
                // Returns false only when no file exists; a failed delete throws to the caller.
                File.Delete(fpath);
                success = true;
            }
            return success;
        }

        public bool IExist()
        {
            return File.Exists(SAU_Environment.GetAppStoragePath(FILENAME));
        }
    }
}

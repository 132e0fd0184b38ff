/*
 * Supplies the XML serialization helpers used by ReportTreeEntity, and the wrapper class whose
 * serialized form is stored as a workbook custom XML part carrying a tree name and its serialized
 * text.
 */
using System;
using System.IO;
using System.Xml.Serialization;

#region Report Tree ...objects
namespace Evdavia.NET.ReportTreeInterfaces
{

    #region Core objects and helpers
    public abstract class ObjectSerializer
    {
      

       
        /// <summary>
        /// Builds a new XmlSerializer for objType on each call and returns what it wrote to a
        /// StringWriter, so the text begins with an XML declaration.
        /// </summary>
        public static string Serialize(object objSave, Type objType) 
        {

            XmlSerializer objSerializer;
            StringWriter objTextWriter;

            string strResult;

            objSerializer = new XmlSerializer(objType);
            objTextWriter = new StringWriter();
            objSerializer.Serialize(objTextWriter,objSave);
            strResult = objTextWriter.ToString();
            
            return strResult;
        }

        public static object Deserialize(string XML, Type objType)
        {
            XmlSerializer objSerializer;
            objSerializer = new XmlSerializer(objType);

            return objSerializer.Deserialize(new StringReader(XML));
        }

    }

    public class ReportTreeCustomXMLPartContainer
    {
        internal static string BASE_ID = "f9093bd0-9379-4cf4-be01-8e8e1b6c1663";
        private string _ID;

        [XmlAttribute("id")]
        public string ID
        {
            // When no ID has been set, builds it once from the fixed prefix, '|' and Name, for
            // example prefix|Sales. The cached value does not follow later changes to Name.
            get { if (string.IsNullOrEmpty(_ID)) _ID = BASE_ID + "|" + this.Name; return _ID; }
            set { _ID = value; }
        }

        [XmlAttribute("name")]
        public string Name{ get; set; }


        [XmlAttribute("treexml")]
        public string TreeXML{get; set;}

        public ReportTreeCustomXMLPartContainer()
        {

        }

  
    }

        #endregion
}

#endregion

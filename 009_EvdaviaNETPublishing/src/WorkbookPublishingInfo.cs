/*
 * Keeps a workbook's publishing settings as one custom XML part inside the workbook, reached only
 * through late-bound reflection. The settings are a flag for automatic distribution from scheduled
 * reports and a list of sheet-to-directive links. The part is found by its root id attribute,
 * which always holds CUSTOM_XML_PART_ID. Loading happens in the workbook constructor; Save
 * replaces the stored part by deleting the old one and adding a freshly serialized one.
 */
using Evdavia.NET.Publishing;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Xml.Serialization;
using System.IO;

namespace Evdavia.NET.Publishing
{
        public class WorkbookPublishingInfo
        {
                /// <summary>
                /// The fixed value written as the root id attribute; CustomXMLPartsUtilities
                /// matches on it to pick this part out from the workbook's other parts.
                /// </summary>
                public const string CUSTOM_XML_PART_ID = "f1d65eda-4999-4c53-9bad-7a9dfbe339b1";
                object _workBook;
                private WorksheetPublishingDirectiveLinkList _PublishingDirectiveLinks = new WorksheetPublishingDirectiveLinkList();

                /// <summary>
                /// XmlSerializer needs this constructor. An instance built this way has no
                /// workbook, so Save requires the other constructor.
                /// </summary>
                public WorkbookPublishingInfo()
                {}

                /// <summary>
                /// Reads the matching part's XML text and loads it. Without a match the defaults
                /// remain: an empty link list with the flag off. The workbook is kept for Save.
                /// </summary>
                public WorkbookPublishingInfo(object workBook)
                {
                        object customXMLPart = CustomXMLPartsUtilities.GetCustomXMLPartForSerialisedXLBIObject(workBook, ID);
                        if ((customXMLPart != null))
                        {
                                string xmlString = (string)customXMLPart.GetType().InvokeMember("XML", System.Reflection.BindingFlags.GetProperty, null, customXMLPart, null);
              
                            LoadFromString(xmlString);
                        }
                        _workBook = workBook;
                }

                void LoadFromString(string xmlString)
                {
                        // Deserializes into a temporary instance and copies its values across,
                        // because an existing instance cannot be filled in place; _workBook is
                        // left unchanged.
                        XmlSerializer serializer = new XmlSerializer(this.GetType());
                        StringReader reader = new StringReader(xmlString);
                        WorkbookPublishingInfo _temp = (WorkbookPublishingInfo)serializer.Deserialize(reader);
                        reader.Close();

                        this.ID = _temp.ID;
                        this.PublishingDirectiveLinks = _temp.PublishingDirectiveLinks;
                        this.AutoDistributeFromScheduledReport = _temp.AutoDistributeFromScheduledReport;
                }

                /// <summary>
                /// The getter always returns the constant and the setter discards its input, so
                /// whatever id a stored part holds, this instance reports and writes the constant.
                /// </summary>
                [XmlAttribute("id")]
                public string ID
                {
                        get
                        {
                                return CUSTOM_XML_PART_ID;
                        }
                        set
                        {
                        }
                }
                [XmlAttribute("AutoDistributeFromScheduledReport")]
                public bool AutoDistributeFromScheduledReport
                {
                        get;
                        set;
                }

                public WorksheetPublishingDirectiveLinkList PublishingDirectiveLinks
                {
                        get
                        {
                                return _PublishingDirectiveLinks;
                        }
                        set
                        {
                                _PublishingDirectiveLinks = value;
                        }
                }

                /// <summary>
                /// Copies the links into a new object array on every read, so changes made to the
                /// array do not reach the list.
                /// </summary>
                public object[] PublishingDirectiveLinksCollection
                {
                        get
                        {
                                ArrayList links = new ArrayList();
                                foreach (WorksheetPublishingDirectiveLink link in _PublishingDirectiveLinks)
                                {
                                        links.Add(link);
                                }
                                return links.ToArray();
                        }
                }
                /// <summary>
                /// Returns 0 when the list has been set to null.
                /// </summary>
                public int PublishingDirectiveLinksCount
                {
                        get
                        {
                                if ((_PublishingDirectiveLinks != null))
                                {
                                        return _PublishingDirectiveLinks.Count;
                                }
                                else
                                {
                                        return 0;
                                }
                        }
                }
                /// <summary>
                /// The index is zero-based; an index outside the list throws
                /// ArgumentOutOfRangeException.
                /// </summary>
                public object GetPublishingDirectiveLink(short index)
                {
                        return _PublishingDirectiveLinks[index];
                }
                public void Save()
                {
                        XmlSerializer sr = new XmlSerializer(this.GetType());
                        StringWriter s = new StringWriter();
                        // The existing part is looked up before this instance is serialized. It is
                        // then deleted before Add, so that the next first-match lookup finds the
                        // new part rather than a stale copy.
                        object customXMLPart = CustomXMLPartsUtilities.GetCustomXMLPartForSerialisedXLBIObject(_workBook, ID);
                        sr.Serialize(s, this);
                        if ((customXMLPart != null))
                        {
                                object[] empty = null;
                                customXMLPart.GetType().InvokeMember("Delete", System.Reflection.BindingFlags.InvokeMethod, null, customXMLPart, empty);
                        }

                        object customXMLParts = _workBook.GetType().InvokeMember("CustomXMLParts", System.Reflection.BindingFlags.GetProperty, null, _workBook, null);
            
                        customXMLParts.GetType().InvokeMember("Add", System.Reflection.BindingFlags.InvokeMethod, null, customXMLParts, new object[]{s.ToString()});
                }
        }
}

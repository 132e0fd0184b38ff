/*
 * Searches a workbook's custom XML parts, reached only through late-bound reflection, for the
 * first part whose root element has an attribute named ID (in any case) whose text equals the
 * given id, ignoring case. WorkbookPublishingInfo uses the result both to load its stored settings
 * and to remove the old part before it saves a new one.
 */
using System;
using System.Reflection;

namespace Evdavia.NET.Publishing
{
    class CustomXMLPartsUtilities
    {


        /// <summary>
        /// Returns the matching part object, or null when no part matches or the workbook has no
        /// parts. Both collections are indexed from 1, so index 0 is never requested.
        /// </summary>
        public static object GetCustomXMLPartForSerialisedXLBIObject(object workBook, string id)
        {
            bool found = false;
            object rtn = null;
            object customXmlPartCol = workBook.GetType().InvokeMember("CustomXMLParts", System.Reflection.BindingFlags.GetProperty, null, workBook, null);
            int count = (int)customXmlPartCol.GetType().InvokeMember("Count", System.Reflection.BindingFlags.GetProperty, null, customXmlPartCol, null);
          
            for (int i = 1; i <= count; i++)
            {
                // Each part is fetched by passing the index as an argument to the indexed
                // CustomXMLParts property, not through the collection object read above.
                object customXmlPart = workBook.GetType().InvokeMember("CustomXMLParts", System.Reflection.BindingFlags.GetProperty, null, workBook, new object[]{i});
                object documentElement = customXmlPart.GetType().InvokeMember("DocumentElement", System.Reflection.BindingFlags.GetProperty, null, customXmlPart, null);
                object attribCol = documentElement.GetType().InvokeMember("Attributes", System.Reflection.BindingFlags.GetProperty, null, documentElement, null);
                int attribCount = (int)attribCol.GetType().InvokeMember("Count", System.Reflection.BindingFlags.GetProperty, null, attribCol, null);
                if (attribCount > 0)
                {
                    for (int j = 1; j <= attribCount; j++)
                    {
                        // Attributes are read by index from the root element in the same way;
                        // BaseName is the attribute name without any namespace prefix.
                        object attrib = documentElement.GetType().InvokeMember("Attributes", System.Reflection.BindingFlags.GetProperty, null, documentElement, new object[]{j});
                        string attribName = (string)attrib.GetType().InvokeMember("BaseName", System.Reflection.BindingFlags.GetProperty, null, attrib, null);
                        string text = (string)attrib.GetType().InvokeMember("Text", System.Reflection.BindingFlags.GetProperty, null, attrib, null);
                        // ToUpper on both sides makes the match case-insensitive, so an attribute
                        // written as id with value ABC matches a lookup for abc.
                        if (attribName.ToUpper() == "ID" && text.ToUpper() == id.ToUpper())
                        {
                            found = true;
                            rtn = customXmlPart;
                            break;
                        }
                    }
                    // The inner break only leaves the attribute loop; this flag stops the outer
                    // part loop as well, so the first matching part wins.
                    if (found)
                    {
                        break;
                    }
                }
            }
            return rtn;
        }
    }
}

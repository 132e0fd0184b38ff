/*
 * Converts a result set to XML text and back. Serializing writes the column names, then each row
 * with a running row number. Each row holds one value element per cell, carrying the text of the
 * value and an isnull flag. Deserializing reads the column names and rows back into a new
 * ResultSet, but every non-null value returns as a string, so an integer 5 comes back as "5".
 */
using ValmeVex.Data;
using ValmeVex.Diagnostics;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

using System.Xml.Linq;

namespace ValmeVex.Data.MemoryDB
{
    public class Serializer
    {
        public static string SerializeResultSetToXML(IResultSet resultSet)
        {
            // The row query captures this counter; XElement enumerates the query when it is built,
            // so rows are numbered 1, 2, 3 in order.
            int rownumber = 0;

            var columns = new XElement("columns",
                                from colname in resultSet.ColumnNames
                                select new XElement("column",
                                    new XAttribute("name", colname)));

            var rows = new XElement("rows",
                from row in resultSet.Rows.Select(row => new {row = row, rn = ++rownumber})
                select new XElement("row",
                    new XAttribute("rownumber", row.rn),
                    new XElement("values",
                        from value in row.row.Values
                        select new XElement("value", 
                        new XAttribute("val", (value == null ? "" : value.ToString())),
                        new XAttribute("isnull", (value == null ? "true" : "false"))))));

            var result = new XElement("resultset",
                columns,
                rows);

            return result.ToString();
        }

        public static IResultSet DeserializeXMLToResultSet(string xml)
        {
            ResultSet result = new ResultSet();
            XDocument doc = XDocument.Parse(xml);

            string[] columnnames = (from column in doc.Descendants("column") select column.Attribute("name").Value).ToArray();
            result.SetColumns(columnnames);

            var rows = (from row in doc.Descendants("row") select row).ToList();

            // The rownumber attribute is ignored; rows are added in document order.
            foreach(var row in rows)
            {
                var values = (from value in row.Descendants("value") select value).ToList();
                List<object> rowvalues = new List<object>();
                foreach(var value in values)
                {
                    // Null is restored from the flag, not from val.
                    if(value.Attribute("isnull").Value == "true")
                    {
                        rowvalues.Add(null);
                    }
                    else
                    {
                        rowvalues.Add(value.Attribute("val").Value);
                    }
                }
                result.AddRow(rowvalues.ToArray());
            }

            return result;
        }

        
    }
}

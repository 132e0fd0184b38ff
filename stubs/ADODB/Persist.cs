// Part of the ADO Recordset stand-in: Save and Open with "Provider=MSPersist" keep a recordset as XML
// in the rowset-persistence layout (a schema of the columns, then one z:row per row). Both persist
// formats are written as XML.
using System;
using System.Globalization;
using System.Linq;
using System.Xml;

namespace ADODB
{
    internal static class Persist
    {
        private const string S = "uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882", DT = "uuid:C2F41010-65B3-11d1-A29F-00AA00C14882",
            RS = "urn:schemas-microsoft-com:rowset", Z = "#RowsetSchema";

        internal static string ToXml(Recordset rs)
        {
            var doc = new XmlDocument();
            var root = doc.CreateElement("xml");
            root.SetAttribute("xmlns:s", S); root.SetAttribute("xmlns:dt", DT); root.SetAttribute("xmlns:rs", RS); root.SetAttribute("xmlns:z", Z);
            doc.AppendChild(root);
            var schema = doc.CreateElement("s", "Schema", S);
            schema.SetAttribute("id", "RowsetSchema");
            root.AppendChild(schema);
            var et = doc.CreateElement("s", "ElementType", S);
            et.SetAttribute("name", "row"); et.SetAttribute("content", "eltOnly");
            schema.AppendChild(et);
            var defs = rs.Defs;
            for (int i = 0; i < defs.Count; i++)
            {
                var at = doc.CreateElement("s", "AttributeType", S);
                at.SetAttribute("name", "c" + i);
                at.SetAttribute("name", RS, defs[i].Name);
                at.SetAttribute("number", RS, (i + 1).ToString());
                at.SetAttribute("type", RS, ((int)defs[i].Type).ToString());
                at.SetAttribute("attributes", RS, defs[i].Attributes.ToString());
                var dt = doc.CreateElement("s", "datatype", S);
                dt.SetAttribute("maxLength", DT, defs[i].DefinedSize.ToString());
                at.AppendChild(dt);
                et.AppendChild(at);
            }
            var data = doc.CreateElement("rs", "data", RS);
            root.AppendChild(data);
            foreach (var row in rs.View.Where(r => !r.IsDeleted))
            {
                var z = doc.CreateElement("z", "row", Z);
                for (int i = 0; i < defs.Count; i++)
                {
                    object v = row.Values[i];
                    if (v is DBNull) continue;
                    z.SetAttribute("c" + i, v is DateTime d ? d.ToString("yyyy-MM-ddTHH:mm:ss.fff", CultureInfo.InvariantCulture)
                        : v is byte[] b ? Convert.ToBase64String(b) : Convert.ToString(v, CultureInfo.InvariantCulture));
                }
                data.AppendChild(z);
            }
            return doc.OuterXml;
        }

        internal static void Load(Recordset rs, string xml)
        {
            var doc = new XmlDocument();
            doc.LoadXml(xml);
            var ns = new XmlNamespaceManager(doc.NameTable);
            ns.AddNamespace("s", S); ns.AddNamespace("rs", RS); ns.AddNamespace("z", Z); ns.AddNamespace("dt", DT);
            rs.mData = new RowSet();
            var names = new System.Collections.Generic.List<string>();
            foreach (XmlElement at in doc.SelectNodes("//s:ElementType/s:AttributeType", ns))
            {
                names.Add(at.GetAttribute("name"));
                var dt = (XmlElement)at.SelectSingleNode("s:datatype", ns);
                rs.Defs.Add(new FieldDef
                {
                    Name = at.HasAttribute("name", RS) ? at.GetAttribute("name", RS) : at.GetAttribute("name"),
                    Type = (DataTypeEnum)int.Parse(at.GetAttribute("type", RS) is string t && t.Length > 0 ? t : "200"),
                    Attributes = int.TryParse(at.GetAttribute("attributes", RS), out int a) ? a : (int)FieldAttributeEnum.adFldIsNullable,
                    DefinedSize = int.TryParse(dt?.GetAttribute("maxLength", DT), out int m) ? m : 0,
                });
            }
            var rows = rs.mData.Rows;
            foreach (XmlElement z in doc.SelectNodes("//rs:data/z:row", ns))
            {
                var vals = new object[names.Count];
                for (int i = 0; i < names.Count; i++)
                {
                    if (!z.HasAttribute(names[i])) { vals[i] = DBNull.Value; continue; }
                    string s = z.GetAttribute(names[i]);
                    var type = rs.Defs[i].Type;
                    vals[i] = type == DataTypeEnum.adVarBinary || type == DataTypeEnum.adLongVarBinary || type == DataTypeEnum.adBinary
                        ? Convert.FromBase64String(s)
                        : type == DataTypeEnum.adDate || type == DataTypeEnum.adDBDate || type == DataTypeEnum.adDBTimeStamp
                            ? DateTime.Parse(s, CultureInfo.InvariantCulture)
                            : Recordset.Coerce(s.Length == 0 && type != DataTypeEnum.adVarChar && type != DataTypeEnum.adVarWChar ? (object)DBNull.Value : ToInvariant(s, type), type);
                }
                rows.Add(new Row { Values = vals });
            }
            rs.IsOpen = true;
        }

        private static object ToInvariant(string s, DataTypeEnum type)
        {
            switch (type)
            {
                case DataTypeEnum.adSingle: case DataTypeEnum.adDouble: return double.Parse(s, CultureInfo.InvariantCulture);
                case DataTypeEnum.adCurrency: case DataTypeEnum.adDecimal: case DataTypeEnum.adNumeric: case DataTypeEnum.adVarNumeric: return decimal.Parse(s, CultureInfo.InvariantCulture);
                default: return s;
            }
        }
    }
}

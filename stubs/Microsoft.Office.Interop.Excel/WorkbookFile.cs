// Stands in for Microsoft Excel's file formats: a workbook is saved and opened in a simple XML form
// of this stand-in (sheets, cells with value type and formula, names, custom XML parts, custom
// document properties), whatever format is asked for; sheets publish as a plain HTML table or a
// plain-text PDF.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Xml.Linq;

namespace Microsoft.Office.Interop.Excel
{
    internal static class WorkbookFile
    {
        public static void Save(Workbook wb, string path)
        {
            var root = new XElement("workbook", new XAttribute("format", (int)wb.FileFormat));
            foreach (var ws in wb.SheetList)
            {
                var sh = new XElement("sheet", new XAttribute("name", ws.Name), new XAttribute("visible", (int)ws.Visible),
                    new XAttribute("codeName", ws.CodeName ?? ws.Name));
                foreach (var kv in ws.CellMap)
                {
                    var c = kv.Value;
                    if (c.Value == null && c.Formula == null && c.NumberFormat == null) continue;
                    var el = new XElement("c", new XAttribute("r", kv.Key.Row), new XAttribute("col", kv.Key.Col));
                    if (c.Formula != null) el.Add(new XAttribute("f", c.Formula));
                    if (c.NumberFormat != null) el.Add(new XAttribute("fmt", Convert.ToString(c.NumberFormat, CultureInfo.InvariantCulture)));
                    if (c.Value != null)
                    {
                        el.Add(new XAttribute("t", Type.GetTypeCode(c.Value.GetType()).ToString()));
                        el.Value = c.Value is DateTime d ? d.ToString("o") : Convert.ToString(c.Value, CultureInfo.InvariantCulture);
                    }
                    sh.Add(el);
                }
                foreach (var n in ws.Names.List) sh.Add(NameElement(n));
                root.Add(sh);
            }
            foreach (var n in wb.Names.List) root.Add(NameElement(n));
            foreach (Office.Core.CustomXMLPart p in wb.CustomXMLParts) root.Add(new XElement("customXml", p.XML));
            foreach (Office.Core.DocumentProperty p in wb.CustomDocumentProperties) root.Add(new XElement("docProperty", new XAttribute("name", p.Name), new XAttribute("type", (int)p.Type), Convert.ToString(p.Value, CultureInfo.InvariantCulture)));
            new XDocument(root).Save(path);
        }

        private static XElement NameElement(Name n) =>
            new XElement("name", new XAttribute("name", n.LocalName), new XAttribute("refersTo", n.RefersTo ?? ""), new XAttribute("visible", n.Visible));

        public static Workbook Load(Application app, string path)
        {
            if (!File.Exists(path))
                throw new COMException("Sorry, we couldn't find " + path + ". Is it possible it was moved, renamed or deleted?", unchecked((int)0x800A03EC));
            XElement root;
            try { root = XDocument.Load(path).Root; }
            catch (System.Xml.XmlException) { root = null; }
            if (root == null || root.Name != "workbook")
                throw new COMException("The file format or file extension of '" + Path.GetFileName(path) + "' is not valid.", unchecked((int)0x800A03EC));
            var wb = new Workbook(app, Path.GetFileName(path)) { FullNameValue = path };
            wb.FileFormat = (XlFileFormat)((int?)root.Attribute("format") ?? 51);
            foreach (var sh in root.Elements("sheet"))
            {
                var ws = wb.AddSheet(null, wb.SheetList.Count > 0 ? wb.SheetList[wb.SheetList.Count - 1] : null, (string)sh.Attribute("name"));
                ws.Visible = (XlSheetVisibility)(int)sh.Attribute("visible");
                ws.CodeName = (string)sh.Attribute("codeName");
                foreach (var el in sh.Elements("c"))
                {
                    var cell = ws.GetCell((int)el.Attribute("r"), (int)el.Attribute("col"), true);
                    cell.Formula = (string)el.Attribute("f");
                    cell.NumberFormat = (string)el.Attribute("fmt");
                    var t = (string)el.Attribute("t");
                    if (t != null)
                    {
                        var code = (TypeCode)Enum.Parse(typeof(TypeCode), t);
                        cell.Value = code == TypeCode.DateTime ? DateTime.Parse(el.Value, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind)
                                   : Convert.ChangeType(el.Value, code, CultureInfo.InvariantCulture);
                    }
                }
                foreach (var n in sh.Elements("name")) ws.Names.Add((string)n.Attribute("name"), (string)n.Attribute("refersTo"), (bool)n.Attribute("visible"));
            }
            foreach (var n in root.Elements("name")) wb.Names.Add((string)n.Attribute("name"), (string)n.Attribute("refersTo"), (bool)n.Attribute("visible"));
            foreach (var x in root.Elements("customXml")) wb.CustomXMLParts.Add(x.Value);
            foreach (var x in root.Elements("docProperty")) wb.CustomDocumentProperties.Add((string)x.Attribute("name"), false, (int)x.Attribute("type"), x.Value);
            if (wb.SheetList.Count > 0) wb.SetActive(wb.SheetList[0]);
            wb.Saved = true;
            return wb;
        }
    }

    internal static class SimpleExport
    {
        private static List<List<string>> Rows(Worksheet ws)
        {
            var rows = new List<List<string>>();
            var used = ws.UsedRange;
            for (int r = 1; r <= used.Rows.Count; r++)
            {
                var row = new List<string>();
                for (int c = 1; c <= used.Columns.Count; c++) row.Add(Convert.ToString(used[r, c].Text));
                rows.Add(row);
            }
            return rows;
        }

        public static void WriteHtml(string path, List<Worksheet> sheets, string title)
        {
            var sb = new StringBuilder("<html><head><meta charset=\"utf-8\"><title>")
                .Append(System.Net.WebUtility.HtmlEncode(title ?? "")).Append("</title></head><body>\n");
            foreach (var ws in sheets)
            {
                sb.Append("<table>\n");
                foreach (var row in Rows(ws))
                {
                    sb.Append("<tr>");
                    foreach (var v in row) sb.Append("<td>").Append(System.Net.WebUtility.HtmlEncode(v)).Append("</td>");
                    sb.Append("</tr>\n");
                }
                sb.Append("</table>\n");
            }
            File.WriteAllText(path, sb.Append("</body></html>\n").ToString());
        }

        /// <summary>One page per sheet, each row as a line of tab-separated text.</summary>
        public static void WritePdf(string path, List<Worksheet> sheets)
        {
            var objects = new List<string> { "<< /Type /Catalog /Pages 2 0 R >>", null, "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>" };
            var kids = new List<string>();
            foreach (var ws in sheets)
            {
                var text = new StringBuilder("BT /F1 10 Tf 40 800 Td 12 TL\n");
                foreach (var row in Rows(ws))
                    text.Append('(').Append(string.Join("    ", row).Replace("\\", "\\\\").Replace("(", "\\(").Replace(")", "\\)")).Append(") '\n");
                text.Append("ET");
                objects.Add("<< /Length " + Encoding.ASCII.GetByteCount(text.ToString()) + " >>\nstream\n" + text + "\nendstream");
                objects.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 3 0 R >> >> /Contents " + (objects.Count) + " 0 R >>");
                kids.Add(objects.Count + " 0 R");
            }
            objects[1] = "<< /Type /Pages /Kids [" + string.Join(" ", kids) + "] /Count " + kids.Count + " >>";
            var pdf = new StringBuilder("%PDF-1.4\n");
            var offsets = new List<int>();
            for (int i = 0; i < objects.Count; i++)
            {
                offsets.Add(Encoding.ASCII.GetByteCount(pdf.ToString()));
                pdf.Append(i + 1).Append(" 0 obj\n").Append(objects[i]).Append("\nendobj\n");
            }
            int xref = Encoding.ASCII.GetByteCount(pdf.ToString());
            pdf.Append("xref\n0 ").Append(objects.Count + 1).Append("\n0000000000 65535 f \n");
            foreach (var o in offsets) pdf.Append(o.ToString("D10")).Append(" 00000 n \n");
            pdf.Append("trailer\n<< /Size ").Append(objects.Count + 1).Append(" /Root 1 0 R >>\nstartxref\n").Append(xref).Append("\n%%EOF\n");
            File.WriteAllBytes(path, Encoding.ASCII.GetBytes(pdf.ToString()));
        }
    }
}

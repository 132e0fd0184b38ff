// Stands in for the report engine's renderer: the detail rows of a report as separated values,
// fixed-width text or a plain data-only workbook (SpreadsheetML), and as lines for the viewer.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Security;
using System.Text;
using CrystalDecisions.ReportAppServer.DataDefModel;
using CrystalDecisions.ReportAppServer.ReportDefModel;

namespace CrystalDecisions.ReportAppServer.Controllers
{
    public static class ReportRenderer
    {
        /// <summary>The design's rows, read once until a refresh drops them.</summary>
        public static DataTable GetRows(ReportDesign design)
        {
            if (design.Rows == null) design.Rows = Rows.Read(design);
            return design.Rows;
        }

        /// <summary>Objects of the sections of one area kind, left to right.</summary>
        private static List<ISCRReportObject> Objects(ReportDesign design, CrAreaSectionKindEnum kind)
        {
            return design.ReportDefinition.AllAreas().Where(a => a.Kind == kind)
                .SelectMany(a => a.Sections).Where(s => !s.Format.EnableSuppress)
                .SelectMany(s => s.ReportObjects).Where(o => !(o is ISCRLineObject))
                .OrderBy(o => o.Top).ThenBy(o => o.Left).ToList();
        }

        /// <summary>A field object's value in a row ("" for what is not a database field or a formula naming one).</summary>
        private static string Value(ReportDesign design, ISCRReportObject o, DataRow row)
        {
            if (o is ISCRTextObject text) return text.Text;
            var field = o as ISCRFieldObject;
            string source = field == null ? null : field.DataSourceName;
            if (source != null && source.StartsWith("{@"))
            {
                var formula = design.DataDefinition.FormulaFields.FindField(source.Trim('{', '}', '@'), CrFieldDisplayNameTypeEnum.crFieldDisplayNameName) as ISCRFormulaField;
                source = formula == null ? null : formula.Text.Trim();
            }
            if (row == null || source == null || !source.StartsWith("{") || !source.EndsWith("}")) return "";
            string column = source.Substring(1, source.Length - 2);
            if (!row.Table.Columns.Contains(column) || row[column] == DBNull.Value) return "";
            object value = row[column];
            if (value is DateTime d) return d.TimeOfDay == TimeSpan.Zero ? d.ToString("yyyy-MM-dd") : d.ToString("yyyy-MM-dd HH:mm:ss");
            if (value is double || value is decimal || value is float)
                return Convert.ToDecimal(value).ToString("F" + (field.FieldFormat == null ? 2 : field.FieldFormat.NumericFormat.NDecimalPlaces), CultureInfo.InvariantCulture);
            return Convert.ToString(value, CultureInfo.InvariantCulture);
        }

        public static string Render(ReportDesign design, CrReportExportFormatEnum format, object options)
        {
            DataTable rows = GetRows(design);
            List<ISCRReportObject> details = Objects(design, CrAreaSectionKindEnum.crAreaSectionKindDetail);
            var sb = new StringBuilder();
            switch (format)
            {
                case CrReportExportFormatEnum.crReportExportFormatCharacterSeparatedValues:
                case CrReportExportFormatEnum.crReportExportFormatTabSeparatedText:
                    var csv = options as CharacterSeparatedValuesExportFormatOptions ?? new CharacterSeparatedValuesExportFormatOptionsClass();
                    string separator = format == CrReportExportFormatEnum.crReportExportFormatTabSeparatedText ? "\t" : csv.Separator;
                    foreach (DataRow row in rows.Rows)
                        sb.Append(string.Join(separator, details.Select(o => csv.Delimiter + Value(design, o, row).Replace(csv.Delimiter, csv.Delimiter + csv.Delimiter) + csv.Delimiter))).Append("\r\n");
                    break;
                case CrReportExportFormatEnum.crReportExportFormatText:
                    var text = options as ISCRTextExportFormatOptions ?? new TextExportFormatOptionsClass();
                    foreach (string line in Lines(design, text.CharactersPerInch)) sb.Append(line).Append("\r\n");
                    break;
                default:
                    sb.Append("<?xml version=\"1.0\"?>\r\n<Workbook xmlns=\"urn:schemas-microsoft-com:office:spreadsheet\" xmlns:ss=\"urn:schemas-microsoft-com:office:spreadsheet\">\r\n<Worksheet ss:Name=\"Report\"><Table>\r\n");
                    foreach (DataRow row in rows.Rows)
                        sb.Append("<Row>").Append(string.Concat(details.Select(o => "<Cell><Data ss:Type=\"String\">" + SecurityElement.Escape(Value(design, o, row)) + "</Data></Cell>"))).Append("</Row>\r\n");
                    sb.Append("</Table></Worksheet>\r\n</Workbook>\r\n");
                    break;
            }
            return sb.ToString();
        }

        /// <summary>The report as text lines: headers once, one line per row, then footers; a column is as wide as its object.</summary>
        public static List<string> Lines(ReportDesign design, int charactersPerInch)
        {
            DataTable rows = GetRows(design);
            var lines = new List<string>();
            Func<List<ISCRReportObject>, DataRow, string> line = (objects, row) =>
                string.Concat(objects.Select(o => Fit(Value(design, o, row), Math.Max(1, o.Width * charactersPerInch / 1440) + 1))).TrimEnd();
            foreach (var kind in new[] { CrAreaSectionKindEnum.crAreaSectionKindReportHeader, CrAreaSectionKindEnum.crAreaSectionKindPageHeader })
                if (Objects(design, kind).Count > 0) lines.Add(line(Objects(design, kind), null));
            List<ISCRReportObject> details = Objects(design, CrAreaSectionKindEnum.crAreaSectionKindDetail);
            foreach (DataRow row in rows.Rows) lines.Add(line(details, row));
            foreach (var kind in new[] { CrAreaSectionKindEnum.crAreaSectionKindPageFooter, CrAreaSectionKindEnum.crAreaSectionKindReportFooter })
                if (Objects(design, kind).Count > 0) lines.Add(line(Objects(design, kind), null));
            return lines;
        }

        private static string Fit(string value, int width)
        {
            return value.Length >= width ? value.Substring(0, width - 1) + " " : value.PadRight(width);
        }
    }
}

namespace CrystalDecisions.ReportAppServer.Controllers
{
    public static class ReportPrinter
    {
        /// <summary>Prints the report's text lines in a fixed-width font, as many to a page as fit.</summary>
        public static void Print(ReportDesign design, System.Drawing.Printing.PrinterSettings printer, System.Drawing.Printing.PageSettings page)
        {
            List<string> lines = ReportRenderer.Lines(design, 12);
            int next = 0;
            using (var document = new System.Drawing.Printing.PrintDocument())
            using (var font = new System.Drawing.Font(System.Drawing.FontFamily.GenericMonospace, 9f))
            {
                document.DocumentName = design.Name;
                document.PrinterSettings = printer;
                document.DefaultPageSettings = page;
                document.PrintPage += (s, e) =>
                {
                    float y = e.MarginBounds.Top, height = font.GetHeight(e.Graphics);
                    while (next < lines.Count && y + height <= e.MarginBounds.Bottom)
                    {
                        e.Graphics.DrawString(lines[next++], font, System.Drawing.Brushes.Black, e.MarginBounds.Left, y);
                        y += height;
                    }
                    e.HasMorePages = next < lines.Count;
                };
                document.Print();
            }
        }
    }
}

// Stands in for the report engine's controllers: the calls that change a report design (tables,
// connections, formulas, groups, sorts, summaries, sections, areas, report objects), the rows
// read through ODBC and the export of those rows.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Odbc;
using CrystalDecisions.ReportAppServer.CommonObjectModel;
using CrystalDecisions.ReportAppServer.DataDefModel;
using CrystalDecisions.ReportAppServer.ReportDefModel;

namespace CrystalDecisions.ReportAppServer.Controllers
{
    public enum CrReportAreaPropertyEnum { crReportAreaPropertyName = 0, crReportAreaPropertyFormat = 1 }

    public enum CrReportSectionPropertyEnum { crReportSectionPropertyName = 0, crReportSectionPropertyHeight = 1, crReportSectionPropertyFormat = 2 }

    public enum CrReportExportFormatEnum { crReportExportFormatRecordToMSExcel = 8, crReportExportFormatText = 9, crReportExportFormatCharacterSeparatedValues = 10, crReportExportFormatTabSeparatedText = 11 }

    /// <summary>One report's design (the main report or a subreport): what the design file holds.</summary>
    [Serializable]
    public class ReportDesign
    {
        public string Name = "";
        public Database Database = new Database();
        public DataDefinition DataDefinition = new DataDefinition();
        public ReportDefinition ReportDefinition = new ReportDefinition();
        public List<ReportDesign> Subreports = new List<ReportDesign>();
        [NonSerialized] public DataTable Rows;
    }

    public class ISCRDataDefController
    {
        internal readonly ReportDesign _design;
        public ISCRDataDefController(ReportDesign design) { _design = design; }
        public DataDefinition DataDefinition { get { return _design.DataDefinition; } }
        public Database Database { get { return _design.Database; } }
        public FormulaFieldController FormulaFieldController { get { return new FormulaFieldController(_design); } }
        public GroupController GroupController { get { return new GroupController(_design); } }
        public SortController SortController { get { return new SortController(_design); } }
        public SummaryFieldController SummaryFieldController { get { return new SummaryFieldController(_design); } }

        /// <summary>A database field, formula or summary by its formula form ({Alias.Field}, {@Formula}).</summary>
        public ISCRField FindFieldByFormulaForm(string formulaForm)
        {
            foreach (ISCRTable table in _design.Database.Tables)
                foreach (ISCRField field in table.DataFields)
                    if (string.Equals(field.FormulaForm, formulaForm, StringComparison.OrdinalIgnoreCase)) return field;
            foreach (ISCRField field in _design.DataDefinition.FormulaFields)
                if (string.Equals(field.FormulaForm, formulaForm, StringComparison.OrdinalIgnoreCase)) return field;
            foreach (ISCRField field in _design.DataDefinition.SummaryFields)
                if (string.Equals(field.FormulaForm, formulaForm, StringComparison.OrdinalIgnoreCase)) return field;
            return null;
        }
    }

    public class DataDefController : ISCRDataDefController
    {
        public DataDefController(ReportDesign design) : base(design) { }
    }

    internal static class ListEdit
    {
        /// <summary>Puts the item at index; -1 (or past the end) adds it last. Returns where it went.</summary>
        public static int Insert<T>(List<T> list, int index, T item)
        {
            if (index < 0 || index > list.Count) index = list.Count;
            list.Insert(index, item);
            return index;
        }

        /// <summary>Replaces the item (the same object, else the first of the same name) by another.</summary>
        public static void Replace<T>(List<T> list, T current, T modified, Func<T, string> name)
        {
            int i = list.IndexOf(current);
            if (i < 0) i = list.FindIndex(x => string.Equals(name(x), name(current), StringComparison.OrdinalIgnoreCase));
            if (i < 0) throw new ArgumentException("The object is not part of the report.");
            list[i] = modified;
        }
    }

    public class FormulaFieldController
    {
        private readonly ReportDesign _design;
        public FormulaFieldController(ReportDesign design) { _design = design; }

        public int AddByName(string name, string text, CrFormulaSyntaxEnum syntax)
        {
            return Add(new FormulaFieldClass { Name = name, Text = text, Syntax = syntax });
        }

        public int Add(ISCRFormulaField formula)
        {
            if (_design.DataDefinition.FormulaFields.FindField(formula.Name, CrFieldDisplayNameTypeEnum.crFieldDisplayNameName) != null)
                throw new ArgumentException("A formula named " + formula.Name + " already exists.");
            return ListEdit.Insert(_design.DataDefinition.FormulaFields, -1, formula);
        }

        public void Modify(ISCRFormulaField current, ISCRFormulaField modified)
        {
            ListEdit.Replace<ISCRField>(_design.DataDefinition.FormulaFields, current, modified, f => f.Name);
        }

        public void Remove(ISCRField formula)
        {
            _design.DataDefinition.FormulaFields.Remove(formula);
        }

        /// <summary>Checks that every {Alias.Field} and {@Formula} the text names exists; returns the error, or "" when there is none.</summary>
        public string Check(ISCRFormulaField formula)
        {
            if (formula == null) return "The formula does not exist.";
            var finder = new DataDefController(_design);
            foreach (System.Text.RegularExpressions.Match m in System.Text.RegularExpressions.Regex.Matches(formula.Text ?? "", @"\{[^{}]+\}"))
                if (finder.FindFieldByFormulaForm(m.Value) == null) return "This field name is not known: " + m.Value;
            return "";
        }
    }

    public class GroupController
    {
        private readonly ReportDesign _design;
        public GroupController(ReportDesign design) { _design = design; }

        /// <summary>Adds the group with its header and footer area (GHn, GFn).</summary>
        public int Add(int index, Group group)
        {
            Groups groups = _design.DataDefinition.Groups;
            int at = ListEdit.Insert(groups, index, group);
            ReportDefinition def = _design.ReportDefinition;
            def.GroupHeaderArea.Insert(at, ReportDefinition.NewArea("GH", CrAreaSectionKindEnum.crAreaSectionKindGroupHeader));
            def.GroupFooterArea.Insert(at, ReportDefinition.NewArea("GF", CrAreaSectionKindEnum.crAreaSectionKindGroupFooter));
            for (int i = 0; i < groups.Count; i++)
            {
                Rename(def.GroupHeaderArea[i], "GH" + (i + 1));
                Rename(def.GroupFooterArea[i], "GF" + (i + 1));
            }
            return at;
        }

        private static void Rename(ISCRArea area, string name)
        {
            if (area.Name == name) return;
            string old = area.Name;
            area.Name = name;
            foreach (Section s in area.Sections)
                if (s.Name.StartsWith(old, StringComparison.OrdinalIgnoreCase) && s.Name.Length > old.Length && char.IsLetter(s.Name[old.Length]))
                    s.Name = name + s.Name.Substring(old.Length);
        }

        public void Modify(Group current, Group modified)
        {
            ListEdit.Replace(_design.DataDefinition.Groups, current, modified, g => g.ConditionField == null ? "" : g.ConditionField.FormulaForm);
        }
    }

    public class SortController
    {
        private readonly ReportDesign _design;
        public SortController(ReportDesign design) { _design = design; }
        public int Add(int index, ISCRSort sort) { return ListEdit.Insert(_design.DataDefinition.Sorts, index, sort); }
    }

    public class SummaryFieldController
    {
        private readonly ReportDesign _design;
        public SummaryFieldController(ReportDesign design) { _design = design; }
        public int Add(int index, SummaryField summary) { return ListEdit.Insert<ISCRField>(_design.DataDefinition.SummaryFields, index, summary); }
    }

    /// <summary>
    /// Tables and their connections. A table's fields are read from its database (ODBC, the
    /// logon property "Connection String") when it is added or verified.
    /// </summary>
    public class DatabaseController
    {
        private readonly ReportDesign _design;
        public DatabaseController(ReportDesign design) { _design = design; }

        public Database Database { get { return _design.Database; } }

        public void AddTable(ISCRTable table, object relatedTableInfo)
        {
            if (_design.Database.Tables.FindByAlias(table.Alias) >= 0)
                throw new ArgumentException("The report already has a table " + table.Alias + ".");
            table.DataFields = ReadFields(table);
            _design.Database.Tables.Add(table);
        }

        public void ModifyTableAlias(ISCRTable table, string alias)
        {
            string old = table.Alias;
            if (_design.Database.Tables.FindByAlias(alias) >= 0 && !string.Equals(old, alias, StringComparison.OrdinalIgnoreCase))
                throw new ArgumentException("The alias " + alias + " is taken.");
            table.Alias = alias;
            foreach (ISCRField f in table.DataFields) ((ISCRDBField)f).TableAlias = alias;
            Rows.RenameAlias(_design, old, alias);
        }

        public void SetTableLocation(ISCRTable current, ISCRTable location)
        {
            current.Name = location.Name;
            current.QualifiedName = location.QualifiedName;
            current.ConnectionInfo = location.ConnectionInfo;
        }

        public ConnectionInfos GetConnectionInfos(object propertyFilter)
        {
            var infos = new ConnectionInfos();
            foreach (ISCRTable table in _design.Database.Tables)
                if (table.ConnectionInfo != null && !infos.Contains(table.ConnectionInfo)) infos.Add(table.ConnectionInfo);
            return infos;
        }

        public void ReplaceConnection(ConnectionInfo current, ConnectionInfo replacement, object fields, int options)
        {
            foreach (ISCRTable table in _design.Database.Tables)
                if (table.ConnectionInfo == current) table.ConnectionInfo = replacement;
            _design.Rows = null;
        }

        /// <summary>Sets the logon of every connection to that server and database.</summary>
        public void LogonEx(string server, string database, string user, string password)
        {
            foreach (ConnectionInfo info in GetConnectionInfos(null))
                if (info.Attributes.get_StringValue("QE_ServerDescription") == server && info.Attributes.get_StringValue("QE_DatabaseName") == database)
                {
                    info.UserName = user;
                    info.Password = password;
                }
        }

        public static Fields ReadFields(ISCRTable table)
        {
            var fields = new Fields();
            using (OdbcConnection connection = Rows.Open(table.ConnectionInfo))
            using (var command = new OdbcCommand("SELECT * FROM " + Rows.Quote(table.Name) + " WHERE 1=0", connection))
            using (OdbcDataReader reader = command.ExecuteReader())
                for (int i = 0; i < reader.FieldCount; i++)
                    fields.Add(new DBField { Name = reader.GetName(i), TableAlias = table.Alias, Type = Rows.ValueType(reader.GetFieldType(i)), Length = 0 });
            return fields;
        }
    }

    /// <summary>The rows of a report, read through ODBC, grouped and sorted as the design says.</summary>
    internal static class Rows
    {
        public static string Quote(string name) { return "\"" + name.Replace("\"", "\"\"") + "\""; }

        public static CrFieldValueTypeEnum ValueType(Type type)
        {
            if (type == typeof(string)) return CrFieldValueTypeEnum.crFieldValueTypeStringField;
            if (type == typeof(bool)) return CrFieldValueTypeEnum.crFieldValueTypeBooleanField;
            if (type == typeof(DateTime)) return CrFieldValueTypeEnum.crFieldValueTypeDateTimeField;
            if (type.IsPrimitive || type == typeof(decimal)) return CrFieldValueTypeEnum.crFieldValueTypeNumberField;
            return CrFieldValueTypeEnum.crFieldValueTypeUnknownField;
        }

        public static OdbcConnection Open(ConnectionInfo info)
        {
            var logon = info == null ? null : info.Attributes.get_ObjectValue("QE_LogonProperties") as PropertyBag;
            string connectionString = logon == null ? null : logon.get_StringValue("Connection String");
            if (string.IsNullOrEmpty(connectionString))
                throw new InvalidOperationException("The table has no ODBC connection.");
            if (info.UserName != null) connectionString += ";UID=" + info.UserName;
            if (info.Password != null) connectionString += ";PWD=" + info.Password;
            var connection = new OdbcConnection(connectionString);
            connection.Open();
            return connection;
        }

        /// <summary>Field references {Old.X} of objects, formulas and sorts follow a table's new alias.</summary>
        public static void RenameAlias(ReportDesign design, string oldAlias, string newAlias)
        {
            string from = "{" + oldAlias + ".", to = "{" + newAlias + ".";
            Func<string, string> swap = s => s == null ? null : System.Text.RegularExpressions.Regex.Replace(s, System.Text.RegularExpressions.Regex.Escape(from), to.Replace("$", "$$"), System.Text.RegularExpressions.RegexOptions.IgnoreCase);
            foreach (ISCRArea area in design.ReportDefinition.AllAreas())
                foreach (Section section in area.Sections)
                    foreach (ISCRReportObject o in section.ReportObjects)
                        if (o is ISCRFieldObject f) f.DataSourceName = swap(f.DataSourceName);
            foreach (ISCRField f in design.DataDefinition.FormulaFields)
                ((ISCRFormulaField)f).Text = swap(((ISCRFormulaField)f).Text);
            foreach (ISCRSort s in design.DataDefinition.Sorts)
                if (s.SortField is ISCRDBField d && string.Equals(d.TableAlias, oldAlias, StringComparison.OrdinalIgnoreCase)) d.TableAlias = newAlias;
            foreach (Group g in design.DataDefinition.Groups)
                if (g.ConditionField is ISCRDBField d && string.Equals(d.TableAlias, oldAlias, StringComparison.OrdinalIgnoreCase)) d.TableAlias = newAlias;
        }

        /// <summary>
        /// Reads every field of the report's tables, one column named "Alias.Field" each, ordered
        /// by the group fields, then the sorts. Tables of one connection are read together.
        /// </summary>
        public static DataTable Read(ReportDesign design)
        {
            Tables tables = design.Database.Tables;
            if (tables.Count == 0) return new DataTable();
            var columns = new List<string>();
            var names = new List<string>();
            var from = new List<string>();
            foreach (ISCRTable table in tables)
            {
                from.Add(Quote(table.Name) + " " + Quote(table.Alias));
                foreach (ISCRField f in table.DataFields)
                {
                    columns.Add(Quote(table.Alias) + "." + Quote(f.Name));
                    names.Add(table.Alias + "." + f.Name);
                }
            }
            var order = new List<string>();
            foreach (Group g in design.DataDefinition.Groups) AddOrder(order, design, g.ConditionField, false);
            foreach (ISCRSort s in design.DataDefinition.Sorts) AddOrder(order, design, s.SortField, s.Direction == CrSortDirectionEnum.crSortDirectionDescendingOrder);
            string sql = "SELECT " + string.Join(", ", columns) + " FROM " + string.Join(", ", from)
                + (order.Count > 0 ? " ORDER BY " + string.Join(", ", order) : "");
            var rows = new DataTable();
            using (OdbcConnection connection = Open(tables[0].ConnectionInfo))
            using (var adapter = new OdbcDataAdapter(sql, connection))
                adapter.Fill(rows);
            for (int i = 0; i < names.Count; i++) rows.Columns[i].ColumnName = names[i];
            return rows;
        }

        private static void AddOrder(List<string> order, ReportDesign design, ISCRField field, bool descending)
        {
            if (field is ISCRDBField d && design.Database.Tables.FindTableByAlias(d.TableAlias) != null)
                order.Add(Quote(d.TableAlias) + "." + Quote(d.Name) + (descending ? " DESC" : ""));
        }
    }

    public class RowsetController
    {
        private readonly ReportDesign _design;
        public RowsetController(ReportDesign design) { _design = design; }

        /// <summary>Drops the rows read so far; the next print or export reads them again.</summary>
        public void Refresh() { _design.Rows = null; }
    }

    public class PrintOptions
    {
        public int PageContentWidth { get; set; }
    }

    /// <summary>Renders the report's rows: separated values, text, or a plain data-only workbook (SpreadsheetML).</summary>
    public class PrintOutputController
    {
        private readonly ReportDesign _design;
        public PrintOutputController(ReportDesign design) { _design = design; }

        /// <summary>The page is 8.5 in less 0.25 in margins each side, in twips.</summary>
        public PrintOptions GetPrintOptions() { return new PrintOptions { PageContentWidth = 11520 }; }

        public byte[] Export(CrReportExportFormatEnum format, object formatOptions)
        {
            return System.Text.Encoding.UTF8.GetBytes(ReportRenderer.Render(_design, format, formatOptions));
        }
    }
}

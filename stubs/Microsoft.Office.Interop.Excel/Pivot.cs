// Stands in for Microsoft Excel's pivot tables, query tables, charts and connections: a pivot table
// keeps its fields and their orientation and lays out the sums (or counts) of its data fields per
// combination of row-field values; the others are kept as plain objects.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    public class PivotCaches : IEnumerable
    {
        private readonly Workbook _book;
        private readonly List<PivotCache> _list = new List<PivotCache>();
        internal PivotCaches(Workbook book) { _book = book; }
        public int Count => _list.Count;
        public PivotCache this[object Index] => _list[Convert.ToInt32(Index) - 1];

        public PivotCache Add(XlPivotTableSourceType SourceType, object SourceData = null)
        {
            var src = SourceData as Range ?? Range.Parse(_book.ActiveSheetInternal ?? _book.SheetList[0], Convert.ToString(SourceData));
            var c = new PivotCache(src);
            _list.Add(c);
            return c;
        }

        public PivotCache Create(XlPivotTableSourceType SourceType, object SourceData = null, object Version = null) => Add(SourceType, SourceData);
        public IEnumerator GetEnumerator() => _list.GetEnumerator();
    }

    public class PivotCache
    {
        internal PivotCache(Range source) { Source = source; }
        internal Range Source;
        public object SourceData { get => Source.Address(true, true, XlReferenceStyle.xlA1, true); set => Source = Range.Parse(Source.Sheet, Convert.ToString(value)); }
        public void Refresh() { }
        public object Connection { get; set; }
        public object CommandType { get; set; }
        public object CommandText { get; set; }

        public PivotTable CreatePivotTable(object TableDestination, object TableName = null, object ReadData = null, object DefaultVersion = null)
        {
            var dest = TableDestination as Range ?? Range.Parse(Source.Sheet, Convert.ToString(TableDestination));
            var pt = new PivotTable(this, dest, Convert.ToString(TableName ?? ("PivotTable" + (dest.Sheet.PivotTableList.Count + 1))));
            dest.Sheet.PivotTableList.Add(pt);
            return pt;
        }
    }

    public class PivotTable
    {
        private readonly List<PivotField> _fields = new List<PivotField>();
        private readonly Range _dest;
        private Range _body;

        internal PivotTable(PivotCache cache, Range dest, string name)
        {
            Cache = cache; _dest = dest; Name = name;
            var header = cache.Source.Rows[1];
            for (int c = 1; c <= header.Columns.Count; c++)
                _fields.Add(new PivotField(this, Convert.ToString(header[1, c].Value), c));
            DataPivotField = new PivotField(this, "Data", 0);
        }

        internal PivotCache Cache;
        public string Name { get; set; }
        public Worksheet Parent => _dest.Sheet;
        public bool RowGrand { get; set; } = true;
        public bool ColumnGrand { get; set; } = true;
        public bool ManualUpdate { get; set; }
        public bool SaveData { get; set; } = true;
        public object TableStyle2 { get; set; }
        public PivotField DataPivotField { get; }
        public string SourceData => Convert.ToString(Cache.SourceData);
        public PivotCache PivotCache() => Cache;

        public object PivotFields(object Index = null) => Index == null ? new PivotFields(_fields) : (object)Field(Index);
        private PivotField Field(object index) =>
            index is string s ? _fields.Find(f => string.Equals(f.Name, s, StringComparison.OrdinalIgnoreCase)) ?? throw new COMException("Unable to get the PivotFields property of the PivotTable class")
                              : _fields[Convert.ToInt32(index) - 1];

        private PivotFields Oriented(XlPivotFieldOrientation o) => new PivotFields(_fields.Where(f => f.Orientation == o).OrderBy(f => f.Position).ToList());
        public PivotFields RowFields => Oriented(XlPivotFieldOrientation.xlRowField);
        public PivotFields ColumnFields => Oriented(XlPivotFieldOrientation.xlColumnField);
        public PivotFields PageFields => Oriented(XlPivotFieldOrientation.xlPageField);
        public PivotFields DataFields => Oriented(XlPivotFieldOrientation.xlDataField);

        public Range TableRange1 { get { Layout(); return _dest.Resize(_body.Row + _body.Rows.Count - _dest.Row, _body.Column + _body.Columns.Count - _dest.Column); } }
        public Range TableRange2 => TableRange1;
        public Range DataBodyRange { get { Layout(); return _body; } }

        public object AddFields(object RowFields = null, object ColumnFields = null, object PageFields = null, object AddToTable = null)
        {
            void set(object names, XlPivotFieldOrientation o)
            {
                if (names == null) return;
                foreach (var n in names is Array a ? a.Cast<object>() : new[] { names }) Field(n).Orientation = o;
            }
            set(RowFields, XlPivotFieldOrientation.xlRowField);
            set(ColumnFields, XlPivotFieldOrientation.xlColumnField);
            set(PageFields, XlPivotFieldOrientation.xlPageField);
            return true;
        }

        public PivotField AddDataField(object Field, object Caption = null, object Function = null)
        {
            var f = Field as PivotField ?? this.Field(Field);
            f.Orientation = XlPivotFieldOrientation.xlDataField;
            if (Function != null) f.Function = (XlConsolidationFunction)Convert.ToInt32(Function);
            return f;
        }

        public void PivotSelect(string Name, object Mode = null, object UseStandardName = null) => TableRange1.Select();
        public object RefreshTable() { Layout(); return true; }

        internal int NextPosition(XlPivotFieldOrientation o) => _fields.Count(f => f.Orientation == o) + 1;

        /// <summary>Writes row-field values and the data fields' sums (or counts) per row-field combination.</summary>
        internal void Layout()
        {
            var rows = RowFields.List; var data = DataFields.List;
            var src = Cache.Source;
            var groups = new List<(object[] Key, double[] Sums)>();
            for (int r = 2; r <= src.Rows.Count; r++)
            {
                var key = rows.Select(f => src[r, f.SourceColumn].Value).ToArray();
                var g = groups.Find(x => x.Key.SequenceEqual(key));
                if (g.Key == null) { g = (key, new double[data.Count]); groups.Add(g); }
                for (int d = 0; d < data.Count; d++)
                {
                    var v = src[r, data[d].SourceColumn].Value;
                    g.Sums[d] += data[d].Function == XlConsolidationFunction.xlCount ? (v == null ? 0 : 1) : (v is double x ? x : 0);
                }
            }
            var sheet = _dest.Sheet;
            int top = _dest.Row + PageFields.Count + (PageFields.Count > 0 ? 1 : 0), left = _dest.Column;
            for (int i = 0; i < rows.Count; i++) sheet.Cells[top, left + i].Value = rows[i].Name;
            for (int d = 0; d < data.Count; d++) sheet.Cells[top, left + rows.Count + d].Value = data[d].Caption;
            for (int gi = 0; gi < groups.Count; gi++)
            {
                for (int i = 0; i < rows.Count; i++) sheet.Cells[top + 1 + gi, left + i].Value = groups[gi].Key[i];
                for (int d = 0; d < data.Count; d++) sheet.Cells[top + 1 + gi, left + rows.Count + d].Value = groups[gi].Sums[d];
            }
            int width = Math.Max(1, data.Count);
            _body = new Range(sheet, top + 1, left + rows.Count, top + Math.Max(1, groups.Count), left + rows.Count + width - 1);
        }
    }

    public class PivotFields : IEnumerable
    {
        internal readonly List<PivotField> List;
        internal PivotFields(List<PivotField> list) { List = list; }
        public int Count => List.Count;
        public PivotField this[object Index] => Index is string s ? List.Find(f => f.Name == s) : List[Convert.ToInt32(Index) - 1];
        public IEnumerator GetEnumerator() => List.GetEnumerator();
    }

    public class PivotField
    {
        private readonly PivotTable _table;
        private XlPivotFieldOrientation _orientation = XlPivotFieldOrientation.xlHidden;
        internal readonly int SourceColumn;

        internal PivotField(PivotTable table, string name, int column) { _table = table; Name = name; SourceColumn = column; }

        public PivotTable Parent => _table;
        public string Name { get; set; }
        public string SourceName => Name;
        public string Caption { get => _caption ?? (Orientation == XlPivotFieldOrientation.xlDataField ? (Function == XlConsolidationFunction.xlCount ? "Count of " : "Sum of ") + Name : Name); set => _caption = value; }
        private string _caption;
        public XlConsolidationFunction Function { get; set; } = XlConsolidationFunction.xlSum;
        public object NumberFormat { get; set; }
        public int Position { get; set; }
        public object Subtotals { get; set; }
        public object DataRange => _table.DataBodyRange;
        public Range LabelRange => _table.TableRange1.Cells[1, 1];
        public IList Items => new ArrayList();
        public object PivotItems(object Index = null) => new ArrayList();

        public XlPivotFieldOrientation Orientation
        {
            get => _orientation;
            set { if (_orientation != value) { Position = _table.NextPosition(value); _orientation = value; } }
        }

        public void AutoSort(XlSortOrder Order, string Field, object PivotLine = null, object CustomSubtotal = null) { SortOrder = Order; }
        public XlSortOrder SortOrder { get; private set; } = XlSortOrder.xlAscending;
    }

    public class QueryTables : IEnumerable
    {
        private readonly Worksheet _sheet;
        private readonly List<QueryTable> _list = new List<QueryTable>();
        internal QueryTables(Worksheet sheet) { _sheet = sheet; }
        public int Count => _list.Count;
        public QueryTable this[object Index] => _list[Convert.ToInt32(Index) - 1];

        public QueryTable Add(object Connection, Range Destination, object Sql = null)
        {
            var q = new QueryTable(Connection, Destination, Sql);
            _list.Add(q);
            return q;
        }

        public IEnumerator GetEnumerator() => _list.GetEnumerator();
    }

    /// <summary>Keeps its connection and command; there is no external data source to fetch from here.</summary>
    public class QueryTable
    {
        internal QueryTable(object connection, Range dest, object sql) { Connection = connection; Destination = dest; CommandText = sql; }
        public object Connection { get; set; }
        public Range Destination { get; }
        public object CommandText { get; set; }
        public object Sql { get => CommandText; set => CommandText = value; }
        public string Name { get; set; }
        public bool FieldNames { get; set; } = true;
        public bool RowNumbers { get; set; }
        public bool FillAdjacentFormulas { get; set; }
        public bool PreserveFormatting { get; set; } = true;
        public bool RefreshOnFileOpen { get; set; }
        public bool BackgroundQuery { get; set; }
        public bool SavePassword { get; set; }
        public bool SaveData { get; set; } = true;
        public bool AdjustColumnWidth { get; set; } = true;
        public bool MaintainConnection { get; set; } = true;
        public bool EnableRefresh { get; set; } = true;
        public bool EnableEditing { get; set; } = true;
        public bool PreserveColumnInfo { get; set; } = true;
        public XlCellInsertionMode RefreshStyle { get; set; } = XlCellInsertionMode.xlInsertDeleteCells;
        public XlCmdType CommandType { get; set; } = XlCmdType.xlCmdSql;
        public Range ResultRange => Destination;

        public bool Refresh(object BackgroundQuery = null) =>
            throw new COMException("The external data source of this query can't be reached.");
        public void Delete() { }
    }

    public class ChartGroup { public bool VaryByCategories { get; set; } }

    public class Chart
    {
        private readonly List<ChartGroup> _groups = new List<ChartGroup> { new ChartGroup() };
        public string Name { get; set; } = "Chart";
        public object ChartGroups(object Index = null) => Index == null ? (object)_groups : _groups[Convert.ToInt32(Index) - 1];
        public void Refresh() { }
    }

    public class ChartObject
    {
        public string Name { get; set; } = "Chart";
        public Chart Chart { get; } = new Chart();
    }

    public class ChartObjects : List<ChartObject>
    {
        public new int Count => base.Count;
    }

    public class Charts : List<Chart> { }

    /// <summary>A workbook's external data connections; this stand-in has none.</summary>
    public class Connections : IEnumerable
    {
        public int Count => 0;
        public IEnumerator GetEnumerator() { yield break; }
    }
}

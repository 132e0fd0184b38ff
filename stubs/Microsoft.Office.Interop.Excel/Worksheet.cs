// Stands in for Microsoft Excel's worksheets: a sheet keeps its cells (values, formulas as text,
// number formats) in memory, with its own names, list objects and active cell/selection.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    internal class Cell
    {
        public object Value;
        public string Formula;
        public object NumberFormat;
        public Cell Clone() => (Cell)MemberwiseClone();
    }

    public class _Worksheet
    {
        internal readonly Dictionary<(int Row, int Col), Cell> CellMap = new Dictionary<(int, int), Cell>();
        internal readonly List<PivotTable> PivotTableList = new List<PivotTable>();
        internal readonly HashSet<int> HiddenRows = new HashSet<int>();
        internal Range ActiveCellRange;
        internal Range SelectionRange;
        private Workbook _parent;

        internal _Worksheet(Workbook parent, string name)
        {
            _parent = parent;
            _name = name;
            Names = new Names(parent, (Worksheet)this);
            ListObjects = new ListObjects((Worksheet)this);
            ActiveCellRange = SelectionRange = new Range((Worksheet)this, 1, 1, 1, 1);
        }

        public Workbook Parent { get => _parent; internal set => _parent = value; }
        public Application Application => _parent.Application;
        public string CodeName { get; internal set; }
        private string _name;
        public string Name
        {
            get => _name;
            set
            {
                foreach (Worksheet s in _parent.SheetList)
                    if (s != this && string.Equals(s.Name, value, StringComparison.OrdinalIgnoreCase))
                        throw new COMException("That name is already taken. Try a different one.");
                _name = value;
                _parent.Saved = false;
            }
        }
        public int Index => _parent.SheetList.IndexOf((Worksheet)this) + 1;
        public XlSheetVisibility Visible { get; set; } = XlSheetVisibility.xlSheetVisible;
        public XlSheetType Type => XlSheetType.xlWorksheet;
        public Names Names { get; }
        public ListObjects ListObjects { get; }
        public bool ProtectContents { get; private set; }
        /// <summary>Whether the sheet shows AutoFilter drop-downs; this stand-in filters nothing, so code only ever turns it off.</summary>
        public bool AutoFilterMode { get; set; }
        public bool EnableCalculation { get; set; } = true;
        public object Next => Index < _parent.SheetList.Count ? _parent.SheetList[Index] : null;
        public object Previous => Index > 1 ? _parent.SheetList[Index - 2] : null;

        public QueryTables QueryTables => _queryTables ?? (_queryTables = new QueryTables((Worksheet)this));
        private QueryTables _queryTables;
        public ChartObjects ChartObjects(object Index = null) => _charts;
        private readonly ChartObjects _charts = new ChartObjects();

        /// <summary>All pivot tables, or one by index or name.</summary>
        public object PivotTables(object Index = null)
        {
            if (Index == null) return PivotTableList;
            if (Index is string s)
                return PivotTableList.Find(p => string.Equals(p.Name, s, StringComparison.OrdinalIgnoreCase)) ?? throw new COMException("Unable to get the PivotTables property of the Worksheet class");
            return PivotTableList[Convert.ToInt32(Index) - 1];
        }

        /// <summary>Pastes what was last copied at the destination (or the active cell).</summary>
        public void Paste(object Destination = null, object Link = null) =>
            Excel.Range.Clipboard?.Copy(Destination as Range ?? ActiveCellRange);

        /// <summary>Worksheet(Cell1, Cell2) gives a range, like Range(Cell1, Cell2).</summary>
        [System.Runtime.CompilerServices.IndexerName("_Default")]
        public Range this[object Cell1, object Cell2 = null] => Range[Cell1, Cell2];

        public Range Cells => new Range((Worksheet)this, 1, 1, Excel.Range.MaxRows, Excel.Range.MaxCols);
        public Range Rows => new Range((Worksheet)this, 1, 1, Excel.Range.MaxRows, Excel.Range.MaxCols, RangeKind.Rows);
        public Range Columns => new Range((Worksheet)this, 1, 1, Excel.Range.MaxRows, Excel.Range.MaxCols, RangeKind.Columns);
        public RangeIndexer Range => new RangeIndexer(() => (Worksheet)this);

        /// <summary>The smallest block holding every cell with a value or formula (A1 on an empty sheet).</summary>
        public Range UsedRange
        {
            get
            {
                int r1 = int.MaxValue, c1 = int.MaxValue, r2 = 0, c2 = 0;
                foreach (var kv in CellMap)
                {
                    if (kv.Value.Value == null && kv.Value.Formula == null) continue;
                    r1 = Math.Min(r1, kv.Key.Row); c1 = Math.Min(c1, kv.Key.Col);
                    r2 = Math.Max(r2, kv.Key.Row); c2 = Math.Max(c2, kv.Key.Col);
                }
                return r2 == 0 ? new Range((Worksheet)this, 1, 1, 1, 1) : new Range((Worksheet)this, r1, c1, r2, c2);
            }
        }

        internal Cell GetCell(int row, int col, bool create)
        {
            if (CellMap.TryGetValue((row, col), out var c)) return c;
            if (!create) return null;
            c = new Cell();
            CellMap[(row, col)] = c;
            return c;
        }

        public void Activate()
        {
            _parent.Activate();
            _parent.SetActive((Worksheet)this);
        }

        public void Select(object Replace = null) => Activate();

        public void Delete()
        {
            if (_parent.SheetList.Count == 1) throw new COMException("A workbook must contain at least one visible worksheet.");
            _parent.RemoveSheet((Worksheet)this);
        }

        /// <summary>Copies the sheet before/after another sheet, or, with neither, into a new workbook that becomes active.</summary>
        public void Copy(object Before = null, object After = null) =>
            new Sheets(_parent, new List<Worksheet> { (Worksheet)this }).Copy(Before, After);

        public void Move(object Before = null, object After = null)
        {
            var list = _parent.SheetList;
            list.Remove((Worksheet)this);
            int at = Before is Worksheet b ? list.IndexOf(b) : After is Worksheet a ? list.IndexOf(a) + 1 : list.Count;
            list.Insert(at, (Worksheet)this);
        }

        internal Worksheet CopyInto(Workbook target, Worksheet before, Worksheet after)
        {
            string name = Name;
            for (int n = 2; target.SheetList.Exists(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase)); n++)
                name = Name + " (" + n + ")";
            var copy = target.AddSheet(before, after ?? (before == null && target.SheetList.Count > 0 ? target.SheetList[target.SheetList.Count - 1] : null), name);
            foreach (var kv in CellMap) copy.CellMap[kv.Key] = kv.Value.Clone();
            copy.Visible = Visible;
            copy.CodeName = CodeName;
            foreach (Name n in Names) copy.Names.Add(n.LocalName, n.RefersTo, n.Visible);
            return copy;
        }

        public void Calculate()
        {
            if (EnableCalculation) Application.OnSheetCalculate((Worksheet)this);
        }

        public void Protect(object Password = null, object DrawingObjects = null, object Contents = null, object Scenarios = null,
            object UserInterfaceOnly = null, object AllowFormattingCells = null, object AllowFormattingColumns = null,
            object AllowFormattingRows = null, object AllowInsertingColumns = null, object AllowInsertingRows = null,
            object AllowInsertingHyperlinks = null, object AllowDeletingColumns = null, object AllowDeletingRows = null,
            object AllowSorting = null, object AllowFiltering = null, object AllowUsingPivotTables = null) => ProtectContents = true;

        public void Unprotect(object Password = null) => ProtectContents = false;

        /// <summary>Writes the sheet as a simple PDF document.</summary>
        public void ExportAsFixedFormat(XlFixedFormatType Type, object Filename = null, object Quality = null, object IncludeDocProperties = null,
            object IgnorePrintAreas = null, object From = null, object To = null, object OpenAfterPublish = null, object FixedFormatExtClassPtr = null)
            => SimpleExport.WritePdf(Convert.ToString(Filename), new List<Worksheet> { (Worksheet)this });

        internal void Changed(Range target)
        {
            _parent.Saved = false;
            Application.OnSheetChange((Worksheet)this, target);
        }
    }

    public class Worksheet : _Worksheet
    {
        internal Worksheet(Workbook parent, string name) : base(parent, name) { CodeName = name; }
    }

    /// <summary>Gives Range["A1"], Range["A1", "B2"] and Range(cell1, cell2) on a sheet or the application.</summary>
    public class RangeIndexer
    {
        private readonly Func<Worksheet> _sheet;
        internal RangeIndexer(Func<Worksheet> sheet) { _sheet = sheet; }

        public Range this[object Cell1, object Cell2 = null]
        {
            get
            {
                var ws = _sheet() ?? throw new COMException("There is no active sheet.");
                var first = Cell1 is Range r1 ? r1 : Range.Parse(ws, Convert.ToString(Cell1));
                if (Cell2 == null) return first;
                var second = Cell2 is Range r2 ? r2 : Range.Parse(ws, Convert.ToString(Cell2));
                return Range.Bounding(first, second);
            }
        }
    }
}

// Stands in for Microsoft Excel's ranges: one or more rectangular blocks of a sheet's in-memory
// cells, reading and writing values and formulas (kept as text, not calculated), with addresses,
// Find, End, Offset/Resize and the row/column views.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;

namespace Microsoft.Office.Interop.Excel
{
    internal enum RangeKind { Cells, Rows, Columns }

    internal struct Block
    {
        public int R1, C1, R2, C2;
        public Block(int r1, int c1, int r2, int c2) { R1 = Math.Min(r1, r2); C1 = Math.Min(c1, c2); R2 = Math.Max(r1, r2); C2 = Math.Max(c1, c2); }
        public int Rows => R2 - R1 + 1;
        public int Cols => C2 - C1 + 1;
    }

    public class Range : _Range, IEnumerable
    {
        public const int MaxRows = 1048576;
        public const int MaxCols = 16384;

        internal readonly Worksheet Sheet;
        internal readonly List<Block> Blocks;
        internal readonly RangeKind Kind;
        private static (string What, bool Whole, bool ByColumns, bool MatchCase, bool Formulas) _lastFind;

        internal Range(Worksheet sheet, int r1, int c1, int r2, int c2, RangeKind kind = RangeKind.Cells)
            : this(sheet, new List<Block> { new Block(r1, c1, r2, c2) }, kind) { }

        internal Range(Worksheet sheet, List<Block> blocks, RangeKind kind = RangeKind.Cells)
        {
            foreach (var b in blocks)
                if (b.R1 < 1 || b.C1 < 1 || b.R2 > MaxRows || b.C2 > MaxCols) throw new COMException("Application-defined or object-defined error");
            Sheet = sheet; Blocks = blocks; Kind = kind;
        }

        private Block First => Blocks[0];

        public Worksheet Worksheet => Sheet;
        public Worksheet Parent => Sheet;
        public Application Application => Sheet.Application;
        public int Row => First.R1;
        public int Column => First.C1;
        public Range Cells => new Range(Sheet, Blocks, RangeKind.Cells);
        public Range Rows => new Range(Sheet, Blocks, RangeKind.Rows);
        public Range Columns => new Range(Sheet, Blocks, RangeKind.Columns);
        public Range EntireRow => new Range(Sheet, Blocks.ConvertAll(b => new Block(b.R1, 1, b.R2, MaxCols)), RangeKind.Rows);
        public Range EntireColumn => new Range(Sheet, Blocks.ConvertAll(b => new Block(1, b.C1, MaxRows, b.C2)), RangeKind.Columns);
        public Areas Areas => new Areas(Blocks.ConvertAll(b => new Range(Sheet, b.R1, b.C1, b.R2, b.C2)));
        public Range MergeArea => this;
        public bool MergeCells { get; set; }
        public Interior Interior { get; } = new Interior();
        public Font Font { get; } = new Font();
        public Borders Borders { get; } = new Borders();
        public object HorizontalAlignment { get; set; }
        public object VerticalAlignment { get; set; }
        public object WrapText { get; set; }
        public object IndentLevel { get; set; }
        public object ColumnWidth { get; set; } = 8.43;
        public object RowHeight { get; set; } = 15.0;
        private object _hidden = false;
        /// <summary>For rows (EntireRow, Rows) kept on the sheet, row by row; otherwise kept on this range.</summary>
        public object Hidden
        {
            get
            {
                if (Kind != RangeKind.Rows) return _hidden;
                foreach (var b in Blocks) for (int r = b.R1; r <= b.R2; r++) if (!Sheet.HiddenRows.Contains(r)) return false;
                return true;
            }
            set
            {
                if (Kind != RangeKind.Rows) { _hidden = value; return; }
                bool hide = Convert.ToBoolean(value);
                foreach (var b in Blocks) for (int r = b.R1; r <= b.R2; r++) if (hide) Sheet.HiddenRows.Add(r); else Sheet.HiddenRows.Remove(r);
            }
        }
        public object Locked { get; set; } = true;
        public FormatConditions FormatConditions { get; } = new FormatConditions();
        public Comment Comment { get; private set; }
        public ListObject ListObject => Sheet.ListObjects.Containing(Row, Column);

        public int Count
        {
            get
            {
                long n = 0;
                foreach (var b in Blocks)
                    n += Kind == RangeKind.Rows ? b.Rows : Kind == RangeKind.Columns ? b.Cols : (long)b.Rows * b.Cols;
                return (int)Math.Min(n, int.MaxValue);
            }
        }

        public long CountLarge => Count;

        /// <summary>Cell (row, column) counted from this range's top-left cell, 1-based; one index counts cells, rows or columns in order.</summary>
        public Range this[object RowIndex, object ColumnIndex = null]
        {
            get
            {
                if (ColumnIndex != null)
                {
                    int col = ColumnIndex is string letters ? ColumnNumber(letters) : Convert.ToInt32(ColumnIndex);
                    int r = First.R1 + Convert.ToInt32(RowIndex) - 1, c = First.C1 + col - 1;
                    return new Range(Sheet, r, c, r, c);
                }
                int i = Convert.ToInt32(RowIndex) - 1;
                if (Kind == RangeKind.Rows) return new Range(Sheet, First.R1 + i, First.C1, First.R1 + i, First.C2);
                if (Kind == RangeKind.Columns) return new Range(Sheet, First.R1, First.C1 + i, First.R2, First.C1 + i);
                int rr = First.R1 + i / First.Cols, cc = First.C1 + i % First.Cols;
                return new Range(Sheet, rr, cc, rr, cc);
            }
        }

        internal override Range RelativeRange(object Cell1, object Cell2)
        {
            var rel = Parse(Sheet, Convert.ToString(Cell1)).Offset(First.R1 - 1, First.C1 - 1);
            return Cell2 == null ? rel : Bounding(rel, Parse(Sheet, Convert.ToString(Cell2)).Offset(First.R1 - 1, First.C1 - 1));
        }

        public Range Offset(object RowOffset = null, object ColumnOffset = null)
        {
            int dr = RowOffset == null ? 0 : Convert.ToInt32(RowOffset), dc = ColumnOffset == null ? 0 : Convert.ToInt32(ColumnOffset);
            return new Range(Sheet, Blocks.ConvertAll(b => new Block(b.R1 + dr, b.C1 + dc, b.R2 + dr, b.C2 + dc)), Kind);
        }

        public Range Resize(object RowSize = null, object ColumnSize = null)
        {
            int rows = RowSize == null ? First.Rows : Convert.ToInt32(RowSize), cols = ColumnSize == null ? First.Cols : Convert.ToInt32(ColumnSize);
            return new Range(Sheet, First.R1, First.C1, First.R1 + rows - 1, First.C1 + cols - 1, Kind);
        }

        private IEnumerable<(int R, int C)> Positions()
        {
            foreach (var b in Blocks)
                for (int r = b.R1; r <= b.R2; r++)
                    for (int c = b.C1; c <= b.C2; c++)
                        yield return (r, c);
        }

        /// <summary>Positions of the cells in this range that hold something, in row order (fast on whole rows/columns).</summary>
        private List<(int R, int C)> FilledPositions()
        {
            var list = new List<(int R, int C)>();
            foreach (var kv in Sheet.CellMap)
            {
                if (kv.Value.Value == null && kv.Value.Formula == null) continue;
                foreach (var b in Blocks)
                    if (kv.Key.Row >= b.R1 && kv.Key.Row <= b.R2 && kv.Key.Col >= b.C1 && kv.Key.Col <= b.C2) { list.Add(kv.Key); break; }
            }
            list.Sort((a, b) => a.R != b.R ? a.R.CompareTo(b.R) : a.C.CompareTo(b.C));
            return list;
        }

        private object Read(Func<Cell, object> one)
        {
            var b = First;
            if (b.Rows == 1 && b.Cols == 1) return one(Sheet.GetCell(b.R1, b.C1, false));
            var arr = Array.CreateInstance(typeof(object), new[] { b.Rows, b.Cols }, new[] { 1, 1 });
            foreach (var kv in Sheet.CellMap)
                if (kv.Key.Row >= b.R1 && kv.Key.Row <= b.R2 && kv.Key.Col >= b.C1 && kv.Key.Col <= b.C2)
                    arr.SetValue(one(kv.Value), kv.Key.Row - b.R1 + 1, kv.Key.Col - b.C1 + 1);
            if (one(null) != null)
                for (int r = 1; r <= b.Rows; r++)
                    for (int c = 1; c <= b.Cols; c++)
                        if (arr.GetValue(r, c) == null) arr.SetValue(one(null), r, c);
            return arr;
        }

        private void Write(object value, bool asFormula)
        {
            if (Sheet.ProtectContents) throw new COMException("The cell or chart you're trying to change is on a protected sheet.");
            var b = First;
            if (value is Array arr && arr.Rank <= 2)
            {
                int lr = arr.GetLowerBound(0), rows = arr.GetLength(0);
                int lc = arr.Rank == 2 ? arr.GetLowerBound(1) : 0, cols = arr.Rank == 2 ? arr.GetLength(1) : 0;
                for (int r = 0; r < b.Rows; r++)
                    for (int c = 0; c < b.Cols; c++)
                    {
                        object v;
                        if (arr.Rank == 1) v = r == 0 || rows == 1 ? (c < rows ? arr.GetValue(lr + c) : null) : null;
                        else v = r < rows && c < cols ? arr.GetValue(lr + r, lc + c) : null;
                        if (arr.Rank == 1 && r > 0) v = c < rows ? arr.GetValue(lr + c) : null;
                        Store(b.R1 + r, b.C1 + c, v, asFormula);
                    }
            }
            else
            {
                foreach (var blk in Blocks)
                    for (int r = blk.R1; r <= blk.R2; r++)
                        for (int c = blk.C1; c <= blk.C2; c++)
                            Store(r, c, value, asFormula);
            }
            Sheet.Changed(this);
        }

        private void Store(int r, int c, object v, bool asFormula)
        {
            if (v is DBNull) v = null;
            if (v is string s && s.StartsWith("=") && s.Length > 1)
            {
                var cell = Sheet.GetCell(r, c, true);
                cell.Formula = s; cell.Value = null;
                return;
            }
            if (asFormula && v is string t)
            {
                if (t.Length == 0) v = null;
                else if (double.TryParse(t, NumberStyles.Float, CultureInfo.InvariantCulture, out var d)) v = d;
            }
            if (v == null && !Sheet.CellMap.ContainsKey((r, c))) return;
            var target = Sheet.GetCell(r, c, true);
            target.Formula = null;
            target.Value = v is int || v is short || v is long || v is float || v is decimal || v is byte ? Convert.ToDouble(v) : v;
        }

        public object Value { get => Read(c => c?.Value); set => Write(value, false); }
        public object Value2
        {
            get => Read(c => c?.Value is DateTime d ? d.ToOADate() : c?.Value);
            set => Write(value, false);
        }
        public object Formula
        {
            get => Read(c => c == null ? "" : c.Formula ?? FormatText(c.Value, null));
            set => Write(value, true);
        }
        public object FormulaR1C1 { get => Formula; set => Formula = value; }
        public object FormulaLocal { get => Formula; set => Formula = value; }
        public object FormulaArray { get => Formula; set => Formula = value; }

        /// <summary>True when every cell holds a formula, False when none does, Null (DBNull) for a mix.</summary>
        public object HasFormula
        {
            get
            {
                bool any = false, all = true;
                foreach (var (r, c) in Positions())
                {
                    bool f = Sheet.GetCell(r, c, false)?.Formula != null;
                    any |= f; all &= f;
                    if (any && !all) return DBNull.Value;
                }
                return all;
            }
        }

        public object Text => FormatText(Sheet.GetCell(Row, Column, false)?.Value, Sheet.GetCell(Row, Column, false)?.NumberFormat);

        public object NumberFormat
        {
            get => Sheet.GetCell(Row, Column, false)?.NumberFormat ?? "General";
            set { foreach (var (r, c) in Positions()) Sheet.GetCell(r, c, true).NumberFormat = value; }
        }
        public object NumberFormatLocal { get => NumberFormat; set => NumberFormat = value; }

        private static string FormatText(object v, object format)
        {
            if (v == null) return "";
            if (v is double d && format is string f && f.Length > 0 && f != "General")
                try { return d.ToString(f.Replace("\"", ""), CultureInfo.CurrentCulture); } catch (FormatException) { }
            return Convert.ToString(v, CultureInfo.CurrentCulture);
        }

        /// <summary>The defined name whose reference is exactly this range.</summary>
        public object Name
        {
            get
            {
                string a = Address(true, true, XlReferenceStyle.xlA1, true);
                foreach (Name n in Sheet.Parent.Names)
                    if (n.RefersToRangeOrNull() is Range r && r.Sheet == Sheet && r.Address(true, true) == Address(true, true)) return n;
                throw new COMException("Exception from HRESULT: 0x800A03EC");
            }
            set => Sheet.Parent.Names.Add(Convert.ToString(value), this);
        }

        public string Address(object RowAbsolute = null, object ColumnAbsolute = null, XlReferenceStyle ReferenceStyle = XlReferenceStyle.xlA1,
            object External = null, object RelativeTo = null)
        {
            bool ra = RowAbsolute == null || Convert.ToBoolean(RowAbsolute), ca = ColumnAbsolute == null || Convert.ToBoolean(ColumnAbsolute);
            var parts = new List<string>();
            foreach (var b in Blocks)
            {
                if (ReferenceStyle == XlReferenceStyle.xlR1C1)
                {
                    string one(int r, int c) => "R" + r + "C" + c;
                    parts.Add(b.Rows == 1 && b.Cols == 1 ? one(b.R1, b.C1) : one(b.R1, b.C1) + ":" + one(b.R2, b.C2));
                    continue;
                }
                string cell(int r, int c) => (ca ? "$" : "") + ColumnLetters(c) + (ra ? "$" : "") + r;
                if (b.C1 == 1 && b.C2 == MaxCols && !(b.R1 == 1 && b.R2 == MaxRows))
                    parts.Add((ra ? "$" : "") + b.R1 + ":" + (ra ? "$" : "") + b.R2);
                else if (b.R1 == 1 && b.R2 == MaxRows && !(b.C1 == 1 && b.C2 == MaxCols))
                    parts.Add((ca ? "$" : "") + ColumnLetters(b.C1) + ":" + (ca ? "$" : "") + ColumnLetters(b.C2));
                else
                    parts.Add(b.Rows == 1 && b.Cols == 1 ? cell(b.R1, b.C1) : cell(b.R1, b.C1) + ":" + cell(b.R2, b.C2));
            }
            string text = string.Join(",", parts);
            if (External != null && Convert.ToBoolean(External))
                text = "[" + Sheet.Parent.Name + "]" + Sheet.Name + "!" + text;
            return text;
        }

        public string AddressLocal(object RowAbsolute = null, object ColumnAbsolute = null, XlReferenceStyle ReferenceStyle = XlReferenceStyle.xlA1,
            object External = null, object RelativeTo = null) => Address(RowAbsolute, ColumnAbsolute, ReferenceStyle, External, RelativeTo);

        public Range Find(object What, object After = null, object LookIn = null, object LookAt = null, object SearchOrder = null,
            XlSearchDirection SearchDirection = XlSearchDirection.xlNext, object MatchCase = null, object MatchByte = null, object SearchFormat = null)
        {
            _lastFind = (Convert.ToString(What, CultureInfo.CurrentCulture),
                LookAt != null && Convert.ToInt32(LookAt) == (int)XlLookAt.xlWhole,
                SearchOrder != null && Convert.ToInt32(SearchOrder) == (int)XlSearchOrder.xlByColumns,
                MatchCase != null && Convert.ToBoolean(MatchCase),
                LookIn == null || Convert.ToInt32(LookIn) == (int)XlFindLookIn.xlFormulas);
            return Search(After as Range, SearchDirection == XlSearchDirection.xlPrevious);
        }

        public Range FindNext(object After = null) => Search(After as Range, false);
        public Range FindPrevious(object After = null) => Search(After as Range, true);

        private Range Search(Range after, bool backwards)
        {
            var f = _lastFind;
            var hits = FilledPositions().FindAll(p =>
            {
                var cell = Sheet.GetCell(p.R, p.C, false);
                string text = f.Formulas && cell.Formula != null ? cell.Formula : Convert.ToString(cell.Value, CultureInfo.CurrentCulture);
                var cmp = f.MatchCase ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase;
                return f.Whole ? string.Equals(text, f.What, cmp) : text.IndexOf(f.What, cmp) >= 0;
            });
            if (hits.Count == 0) return null;
            if (f.ByColumns) hits.Sort((a, b) => a.C != b.C ? a.C.CompareTo(b.C) : a.R.CompareTo(b.R));
            if (backwards) hits.Reverse();
            // The search starts after the given cell (the range's first cell by default) and wraps round.
            int ar = after?.Row ?? First.R1, ac = after?.Column ?? First.C1;
            Func<(int R, int C), long> key = f.ByColumns ? (Func<(int R, int C), long>)(p => (long)p.C * MaxRows + p.R) : p => (long)p.R * MaxCols + p.C;
            long start = key((ar, ac));
            foreach (var h in hits)
                if (backwards ? key(h) < start : key(h) > start) return new Range(Sheet, h.R, h.C, h.R, h.C);
            return new Range(Sheet, hits[0].R, hits[0].C, hits[0].R, hits[0].C);
        }

        /// <summary>The cell Ctrl+arrow reaches: the end of the filled run, or the next filled cell, or the sheet's edge.</summary>
        public Range End(XlDirection Direction)
        {
            int dr = 0, dc = 0, r = Row, c = Column;
            switch (Direction)
            {
                case XlDirection.xlUp: dr = -1; break;
                case XlDirection.xlDown: dr = 1; break;
                case XlDirection.xlToLeft: dc = -1; break;
                default: dc = 1; break;
            }
            bool filled(int rr, int cc) { var x = Sheet.GetCell(rr, cc, false); return x != null && (x.Value != null || x.Formula != null); }
            bool inside(int rr, int cc) => rr >= 1 && rr <= MaxRows && cc >= 1 && cc <= MaxCols;
            if (filled(r, c) && inside(r + dr, c + dc) && filled(r + dr, c + dc))
            {
                while (inside(r + dr, c + dc) && filled(r + dr, c + dc)) { r += dr; c += dc; }
            }
            else
            {
                // Jump to the next filled cell; the sheet's cells are looked at directly rather than one by one.
                int best = -1;
                foreach (var k in Sheet.CellMap.Keys)
                {
                    if (!filled(k.Row, k.Col)) continue;
                    int dist = dr != 0 ? (k.Col == c ? (k.Row - r) * dr : -1) : (k.Row == r ? (k.Col - c) * dc : -1);
                    if (dist > 0 && (best < 0 || dist < best)) best = dist;
                }
                if (best > 0) { r += dr * best; c += dc * best; }
                else { r = dr < 0 ? 1 : dr > 0 ? MaxRows : r; c = dc < 0 ? 1 : dc > 0 ? MaxCols : c; }
            }
            return new Range(Sheet, r, c, r, c);
        }

        public Range SpecialCells(XlCellType Type, object Value = null)
        {
            var blocks = new List<Block>();
            foreach (var (r, c) in FilledPositions())
            {
                var cell = Sheet.GetCell(r, c, false);
                bool hit = Type == XlCellType.xlCellTypeFormulas ? cell.Formula != null
                         : Type == XlCellType.xlCellTypeConstants ? cell.Formula == null && cell.Value != null
                         : Type != XlCellType.xlCellTypeBlanks;
                if (hit) blocks.Add(new Block(r, c, r, c));
            }
            if (blocks.Count == 0) throw new COMException("No cells were found.");
            return new Range(Sheet, blocks);
        }

        public object Select()
        {
            Sheet.SelectionRange = this;
            Sheet.ActiveCellRange = new Range(Sheet, Row, Column, Row, Column);
            Sheet.Application.OnSheetSelectionChange(Sheet, this);
            return true;
        }

        public object Activate()
        {
            Sheet.Activate();
            return Select();
        }

        public object Clear() { foreach (var (r, c) in Positions()) Sheet.CellMap.Remove((r, c)); return true; }
        public object ClearContents() { Write(null, false); return true; }
        public object ClearFormats() { foreach (var (r, c) in Positions()) { var x = Sheet.GetCell(r, c, false); if (x != null) x.NumberFormat = null; } return true; }
        public object Calculate() { Sheet.Calculate(); return true; }
        public object AutoFit() => true;

        public object Copy(object Destination = null)
        {
            if (Destination is Range dest)
            {
                foreach (var (r, c) in Positions())
                {
                    var src = Sheet.GetCell(r, c, false);
                    var key = (dest.Row + r - Row, dest.Column + c - Column);
                    if (src == null) dest.Sheet.CellMap.Remove(key); else dest.Sheet.CellMap[key] = src.Clone();
                }
                dest.Sheet.Changed(dest);
            }
            else Clipboard = this;
            return true;
        }

        internal static Range Clipboard;

        public object PasteSpecial(XlPasteType Paste = XlPasteType.xlPasteAll, XlPasteSpecialOperation Operation = XlPasteSpecialOperation.xlPasteSpecialOperationNone,
            object SkipBlanks = null, object Transpose = null)
        {
            if (Clipboard == null) return false;
            Clipboard.Copy(this);
            if (Paste == XlPasteType.xlPasteValues)
                foreach (var (r, c) in Clipboard.Positions())
                {
                    var x = Sheet.GetCell(Row + r - Clipboard.Row, Column + c - Clipboard.Column, false);
                    if (x != null) x.Formula = null;
                }
            return true;
        }

        /// <summary>Shifts the sheet's cells down or right to make room for this range.</summary>
        public object Insert(object Shift = null, object CopyOrigin = null)
        {
            bool down = Kind == RangeKind.Rows || Shift == null || Convert.ToInt32(Shift) == (int)XlDirection.xlDown || Convert.ToInt32(Shift) == (int)XlInsertShiftDirection.xlShiftDown;
            MoveCells(First, down, down ? First.Rows : First.Cols);
            return true;
        }

        /// <summary>Removes this range's cells, shifting the rest up or left.</summary>
        public object Delete(object Shift = null)
        {
            bool up = Kind == RangeKind.Rows || Shift == null || Convert.ToInt32(Shift) == (int)XlDirection.xlUp || Convert.ToInt32(Shift) == (int)XlDeleteShiftDirection.xlShiftUp;
            foreach (var (r, c) in Positions()) Sheet.CellMap.Remove((r, c));
            MoveCells(First, up, up ? -First.Rows : -First.Cols);
            return true;
        }

        private void MoveCells(Block b, bool vertical, int by)
        {
            var moved = new List<KeyValuePair<(int Row, int Col), Cell>>();
            foreach (var kv in Sheet.CellMap)
                if (vertical ? kv.Key.Col >= b.C1 && kv.Key.Col <= b.C2 && kv.Key.Row >= b.R1 + (by < 0 ? -by : 0)
                             : kv.Key.Row >= b.R1 && kv.Key.Row <= b.R2 && kv.Key.Col >= b.C1 + (by < 0 ? -by : 0))
                    moved.Add(kv);
            foreach (var kv in moved) Sheet.CellMap.Remove(kv.Key);
            foreach (var kv in moved)
                Sheet.CellMap[vertical ? (kv.Key.Row + by, kv.Key.Col) : (kv.Key.Row, kv.Key.Col + by)] = kv.Value;
            Sheet.Changed(this);
        }

        /// <summary>Fills the destination from this range's cells, repeating them.</summary>
        public object AutoFill(Range Destination, XlAutoFillType Type = XlAutoFillType.xlFillDefault)
        {
            var b = First;
            foreach (var (r, c) in Destination.Positions())
            {
                var src = Sheet.GetCell(b.R1 + (r - Destination.Row) % b.Rows, b.C1 + (c - Destination.Column) % b.Cols, false);
                if (src != null) Sheet.CellMap[(r, c)] = src.Clone();
            }
            Sheet.Changed(Destination);
            return true;
        }

        /// <summary>Writes the rows of an ADO-style recordset (Fields, EOF, MoveNext) from this cell on; returns the rows written.</summary>
        public int CopyFromRecordset(object Data, object MaxRows = null, object MaxColumns = null)
        {
            dynamic rs = Data;
            int fields = (int)rs.Fields.Count, max = MaxRows == null ? int.MaxValue : Convert.ToInt32(MaxRows);
            if (MaxColumns != null) fields = Math.Min(fields, Convert.ToInt32(MaxColumns));
            int n = 0;
            while (!(bool)rs.EOF && n < max)
            {
                for (int i = 0; i < fields; i++) Store(Row + n, Column + i, (object)rs.Fields[i].Value, false);
                n++;
                rs.MoveNext();
            }
            Sheet.Changed(this);
            return n;
        }

        public Comment AddComment(object Text = null) => Comment = new Comment(Convert.ToString(Text));
        public void ClearComments() => Comment = null;

        public IEnumerator GetEnumerator()
        {
            if (Kind == RangeKind.Rows) { for (int i = 1; i <= First.Rows; i++) yield return this[i]; yield break; }
            if (Kind == RangeKind.Columns) { for (int i = 1; i <= First.Cols; i++) yield return this[i]; yield break; }
            foreach (var (r, c) in Positions()) yield return new Range(Sheet, r, c, r, c);
        }

        // ---- addresses ----

        public static string ColumnLetters(int col)
        {
            var sb = new StringBuilder();
            for (; col > 0; col = (col - 1) / 26) sb.Insert(0, (char)('A' + (col - 1) % 26));
            return sb.ToString();
        }

        public static int ColumnNumber(string letters)
        {
            int n = 0;
            foreach (char ch in letters.ToUpperInvariant()) n = n * 26 + (ch - 'A' + 1);
            return n;
        }

        private static readonly Regex CellRef = new Regex(@"^\$?([A-Za-z]{1,3})\$?(\d{1,7})(?::\$?([A-Za-z]{1,3})\$?(\d{1,7}))?$");
        private static readonly Regex ColRef = new Regex(@"^\$?([A-Za-z]{1,3}):\$?([A-Za-z]{1,3})$");
        private static readonly Regex RowRef = new Regex(@"^\$?(\d{1,7}):\$?(\d{1,7})$");
        private static readonly Regex R1C1Ref = new Regex(@"^R(\d+)C(\d+)(?::R(\d+)C(\d+))?$", RegexOptions.IgnoreCase);

        /// <summary>Reads "A1", "$A$1:$B$2", "A:C", "1:3", "Sheet!A1", "'My sheet'!A1:B2", "A1,C3" or a defined name.</summary>
        internal static Range Parse(Worksheet sheet, string text)
        {
            text = (text ?? "").Trim();
            if (text.StartsWith("=")) text = text.Substring(1);
            int bang = text.LastIndexOf('!');
            if (bang > 0)
            {
                string sheetName = text.Substring(0, bang);
                if (sheetName.StartsWith("'") && sheetName.EndsWith("'")) sheetName = sheetName.Substring(1, sheetName.Length - 2).Replace("''", "'");
                int close = sheetName.IndexOf(']');
                if (close >= 0) sheetName = sheetName.Substring(close + 1);
                var other = sheet.Parent.SheetList.Find(s => string.Equals(s.Name, sheetName, StringComparison.OrdinalIgnoreCase))
                            ?? throw new COMException("Exception from HRESULT: 0x800A03EC");
                return Parse(other, text.Substring(bang + 1));
            }
            var blocks = new List<Block>();
            foreach (var piece in text.Split(','))
            {
                string p = piece.Trim();
                Match m;
                if ((m = CellRef.Match(p)).Success)
                {
                    int r1 = int.Parse(m.Groups[2].Value), c1 = ColumnNumber(m.Groups[1].Value);
                    blocks.Add(m.Groups[3].Success ? new Block(r1, c1, int.Parse(m.Groups[4].Value), ColumnNumber(m.Groups[3].Value)) : new Block(r1, c1, r1, c1));
                }
                else if ((m = ColRef.Match(p)).Success) blocks.Add(new Block(1, ColumnNumber(m.Groups[1].Value), MaxRows, ColumnNumber(m.Groups[2].Value)));
                else if ((m = RowRef.Match(p)).Success) blocks.Add(new Block(int.Parse(m.Groups[1].Value), 1, int.Parse(m.Groups[2].Value), MaxCols));
                else if ((m = R1C1Ref.Match(p)).Success)
                {
                    int r1 = int.Parse(m.Groups[1].Value), c1 = int.Parse(m.Groups[2].Value);
                    blocks.Add(m.Groups[3].Success ? new Block(r1, c1, int.Parse(m.Groups[3].Value), int.Parse(m.Groups[4].Value)) : new Block(r1, c1, r1, c1));
                }
                else
                {
                    var named = sheet.Names.Lookup(p) ?? sheet.Parent.Names.Lookup(p);
                    var target = named?.RefersToRangeOrNull() ?? throw new COMException("Exception from HRESULT: 0x800A03EC");
                    if (blocks.Count == 0 && text.IndexOf(',') < 0) return target;
                    if (target.Sheet != sheet) throw new COMException("Exception from HRESULT: 0x800A03EC");
                    blocks.AddRange(target.Blocks);
                    continue;
                }
                var last = blocks[blocks.Count - 1];
                if (last.R1 < 1 || last.C1 < 1 || last.R2 > MaxRows || last.C2 > MaxCols) throw new COMException("Exception from HRESULT: 0x800A03EC");
            }
            return new Range(sheet, blocks);
        }

        internal static Range Bounding(Range a, Range b)
        {
            var x = a.First; var y = b.Blocks[b.Blocks.Count - 1];
            return new Range(a.Sheet, Math.Min(x.R1, y.R1), Math.Min(x.C1, y.C1), Math.Max(x.R2, y.R2), Math.Max(x.C2, y.C2));
        }

        internal static Range Intersect(Range a, Range b)
        {
            if (a == null || b == null || a.Sheet != b.Sheet) return null;
            var blocks = new List<Block>();
            foreach (var x in a.Blocks)
                foreach (var y in b.Blocks)
                {
                    int r1 = Math.Max(x.R1, y.R1), c1 = Math.Max(x.C1, y.C1), r2 = Math.Min(x.R2, y.R2), c2 = Math.Min(x.C2, y.C2);
                    if (r1 <= r2 && c1 <= c2) blocks.Add(new Block(r1, c1, r2, c2));
                }
            return blocks.Count == 0 ? null : new Range(a.Sheet, blocks);
        }

        internal static Range Union(Range a, Range b)
        {
            if (a == null) return b;
            if (b == null) return a;
            var blocks = new List<Block>(a.Blocks);
            blocks.AddRange(b.Blocks);
            return new Range(a.Sheet, blocks);
        }
    }

    /// <summary>Holds the Range member of a range (a member can't share its class's name in C#).</summary>
    public abstract class _Range
    {
        internal abstract Range RelativeRange(object Cell1, object Cell2);
        /// <summary>A range given relative to this range's top-left cell.</summary>
        public Range Range(object Cell1, object Cell2 = null) => RelativeRange(Cell1, Cell2);
    }

    public class Areas : IEnumerable
    {
        private readonly List<Range> _list;
        internal Areas(List<Range> list) { _list = list; }
        public int Count => _list.Count;
        public Range this[int Index] => _list[Index - 1];
        public IEnumerator GetEnumerator() => _list.GetEnumerator();
    }

    public class Interior
    {
        public object Color { get; set; }
        public object ColorIndex { get; set; }
        public object Pattern { get; set; }
        public object PatternColor { get; set; }
        public object PatternColorIndex { get; set; }
        public object ThemeColor { get; set; }
        public object TintAndShade { get; set; }
    }

    public class Font
    {
        public object Name { get; set; } = "Calibri";
        public object Size { get; set; } = 11.0;
        public object Bold { get; set; } = false;
        public object Italic { get; set; } = false;
        public object Underline { get; set; }
        public object Color { get; set; }
        public object ColorIndex { get; set; }
        public object ThemeColor { get; set; }
        public object TintAndShade { get; set; }
    }

    public class Border
    {
        public object LineStyle { get; set; }
        public object Weight { get; set; }
        public object Color { get; set; }
        public object ColorIndex { get; set; }
    }

    public class Borders : IEnumerable
    {
        private readonly Dictionary<XlBordersIndex, Border> _map = new Dictionary<XlBordersIndex, Border>();
        public Border this[XlBordersIndex Index] { get { if (!_map.TryGetValue(Index, out var b)) _map[Index] = b = new Border(); return b; } }
        public object LineStyle { get; set; }
        public object Weight { get; set; }
        public object Color { get; set; }
        public object ColorIndex { get; set; }
        public int Count => _map.Count;
        public IEnumerator GetEnumerator() => _map.Values.GetEnumerator();
    }

    public class Comment
    {
        private string _text;
        internal Comment(string text) { _text = text; }
        public string Text(object Text = null, object Start = null, object Overwrite = null)
        {
            if (Text != null) _text = Convert.ToString(Text);
            return _text;
        }
        public bool Visible { get; set; }
    }

    public class FormatCondition
    {
        internal FormatCondition(XlFormatConditionType type, object op, object f1, object f2) { Type = (int)type; Operator = op; Formula1 = Convert.ToString(f1); Formula2 = Convert.ToString(f2); }
        public int Type { get; }
        public object Operator { get; }
        public string Formula1 { get; }
        public string Formula2 { get; }
        public Font Font { get; } = new Font();
        public Interior Interior { get; } = new Interior();
        public bool StopIfTrue { get; set; }
        public void SetFirstPriority() { }
        public void Delete() { }
    }

    public class FormatConditions : IEnumerable
    {
        private readonly List<FormatCondition> _list = new List<FormatCondition>();
        public int Count => _list.Count;
        public FormatCondition this[object Index] => _list[Convert.ToInt32(Index) - 1];
        public FormatCondition Add(XlFormatConditionType Type, object Operator = null, object Formula1 = null, object Formula2 = null)
        {
            var f = new FormatCondition(Type, Operator, Formula1, Formula2);
            _list.Add(f);
            return f;
        }
        public void Delete() => _list.Clear();
        public IEnumerator GetEnumerator() => _list.GetEnumerator();
    }
}

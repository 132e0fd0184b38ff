// Stands in for Microsoft Excel's tables (list objects): a named block of a sheet whose first row
// holds the column headers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    public class ListObjects : IEnumerable
    {
        private readonly Worksheet _sheet;
        private readonly List<ListObject> _list = new List<ListObject>();
        internal ListObjects(Worksheet sheet) { _sheet = sheet; }

        public Worksheet Parent => _sheet;
        public int Count => _list.Count;

        public ListObject this[object Index]
        {
            get
            {
                if (Index is string s)
                    return _list.Find(l => string.Equals(l.Name, s, StringComparison.OrdinalIgnoreCase)) ?? throw new COMException("Subscript out of range");
                return _list[Convert.ToInt32(Index) - 1];
            }
        }

        public ListObject Add(XlListObjectSourceType SourceType = XlListObjectSourceType.xlSrcRange, object Source = null, object LinkSource = null,
            XlYesNoGuess XlListObjectHasHeaders = XlYesNoGuess.xlGuess, object Destination = null, object TableStyleName = null)
        {
            var range = Source as Range ?? _sheet.UsedRange;
            var lo = new ListObject(_sheet, "Table" + (_list.Count + 1), range);
            _list.Add(lo);
            return lo;
        }

        internal ListObject Containing(int row, int col) =>
            _list.Find(l => row >= l.Range.Row && row < l.Range.Row + l.Range.Rows.Count && col >= l.Range.Column && col < l.Range.Column + l.Range.Columns.Count);

        internal void Remove(ListObject lo) => _list.Remove(lo);

        public IEnumerator GetEnumerator() => _list.GetEnumerator();
    }

    public class ListObject
    {
        private readonly Worksheet _sheet;
        internal ListObject(Worksheet sheet, string name, Range range) { _sheet = sheet; Name = name; Range = range; }

        public Worksheet Parent => _sheet;
        public string Name { get; set; }
        public string DisplayName { get => Name; set => Name = value; }
        public Range Range { get; private set; }
        public bool ShowHeaders { get; set; } = true;
        public bool ShowTotals { get; set; }
        public object TableStyle { get; set; }
        public Range HeaderRowRange => Range.Rows[1];
        public Range DataBodyRange => Range.Rows.Count < 2 ? null : Range.Offset(1, 0).Resize(Range.Rows.Count - 1, Range.Columns.Count);
        public ListColumns ListColumns => new ListColumns(this);
        public ListRows ListRows => new ListRows(this);
        public void Resize(Range Range) => this.Range = Range;
        public void Unlist() => _sheet.ListObjects.Remove(this);
        public void Delete() { Range.Clear(); _sheet.ListObjects.Remove(this); }
    }

    public class ListColumns : IEnumerable
    {
        private readonly ListObject _lo;
        internal ListColumns(ListObject lo) { _lo = lo; }
        public int Count => _lo.Range.Columns.Count;

        /// <summary>1-based index or header name.</summary>
        public ListColumn this[object Index]
        {
            get
            {
                if (Index is string s)
                {
                    for (int i = 1; i <= Count; i++)
                        if (string.Equals(Convert.ToString(_lo.Range[1, i].Value), s, StringComparison.OrdinalIgnoreCase)) return new ListColumn(_lo, i);
                    throw new COMException("Subscript out of range");
                }
                return new ListColumn(_lo, Convert.ToInt32(Index));
            }
        }

        public IEnumerator GetEnumerator() { for (int i = 1; i <= Count; i++) yield return new ListColumn(_lo, i); }
    }

    public class ListColumn
    {
        private readonly ListObject _lo;
        internal ListColumn(ListObject lo, int index) { _lo = lo; Index = index; }
        public int Index { get; }
        public string Name { get => Convert.ToString(_lo.Range[1, Index].Value); set => _lo.Range[1, Index].Value = value; }
        public Range Range => _lo.Range.Columns[Index];
        public Range DataBodyRange => _lo.DataBodyRange?.Columns[Index];
    }

    public class ListRows : IEnumerable
    {
        private readonly ListObject _lo;
        internal ListRows(ListObject lo) { _lo = lo; }
        public int Count => _lo.Range.Rows.Count - 1;
        public ListRow this[object Index] => new ListRow(_lo.Range.Rows[Convert.ToInt32(Index) + 1]);
        public IEnumerator GetEnumerator() { for (int i = 1; i <= Count; i++) yield return this[i]; }
    }

    public class ListRow
    {
        internal ListRow(Range r) { Range = r; }
        public Range Range { get; }
    }
}

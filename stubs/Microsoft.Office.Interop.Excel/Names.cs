// Stands in for Microsoft Excel's defined names: workbook- and sheet-level names that keep the
// reference text the code gives them and resolve it to a range on request.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    public class Names : IEnumerable
    {
        private readonly Workbook _book;
        private readonly Worksheet _sheet;
        internal readonly List<Name> List = new List<Name>();

        internal Names(Workbook book, Worksheet sheet = null) { _book = book; _sheet = sheet; }

        public object Parent => (object)_sheet ?? _book;
        public Application Application => _book.Application;

        /// <summary>The workbook's names include the sheet-level ones, as "Sheet!Name".</summary>
        private List<Name> All
        {
            get
            {
                if (_sheet != null) return List;
                var all = new List<Name>(List);
                foreach (var s in _book.SheetList) all.AddRange(s.Names.List);
                return all;
            }
        }

        public int Count => All.Count;

        [System.Runtime.CompilerServices.IndexerName("_Default")]
        public Name this[object Index] => Item(Index);

        /// <summary>Item(n), as late-bound callers reach it by reflection.</summary>
        public Name Item(int Index) => Item((object)Index, null, null);

        public Name Item(object Index = null, object IndexLocal = null, object RefersTo = null)
        {
            var key = Index ?? IndexLocal;
            if (key is string s) return Lookup(s) ?? throw new COMException("Exception from HRESULT: 0x800A03EC");
            if (key != null)
            {
                int i = Convert.ToInt32(key);
                var all = All;
                if (i < 1 || i > all.Count) throw new COMException("Exception from HRESULT: 0x800A03EC");
                return all[i - 1];
            }
            return All.Find(n => n.RefersTo == Convert.ToString(RefersTo)) ?? throw new COMException("Exception from HRESULT: 0x800A03EC");
        }

        internal Name Lookup(string name) =>
            All.Find(n => string.Equals(n.Name, name, StringComparison.OrdinalIgnoreCase)
                          || (_sheet != null && string.Equals(n.LocalName, name, StringComparison.OrdinalIgnoreCase)));

        /// <summary>Adds or replaces a name; "Sheet1!X" makes a sheet-level name.</summary>
        public Name Add(object Name = null, object RefersTo = null, object Visible = null, object MacroType = null, object ShortcutKey = null,
            object Category = null, object NameLocal = null, object RefersToLocal = null, object CategoryLocal = null, object RefersToR1C1 = null, object RefersToR1C1Local = null)
        {
            string text = Convert.ToString(Name ?? NameLocal);
            if (string.IsNullOrEmpty(text) || text.IndexOf(' ') >= 0) throw new COMException("The syntax of this name isn't correct.");
            int bang = text.LastIndexOf('!');
            if (bang > 0 && _sheet == null)
            {
                string sheetName = text.Substring(0, bang).Trim('\'');
                var ws = _book.SheetList.Find(s => string.Equals(s.Name, sheetName, StringComparison.OrdinalIgnoreCase))
                         ?? throw new COMException("Exception from HRESULT: 0x800A03EC");
                return ws.Names.Add(text.Substring(bang + 1), RefersTo ?? RefersToLocal ?? RefersToR1C1, Visible);
            }
            object target = RefersTo ?? RefersToLocal ?? RefersToR1C1 ?? RefersToR1C1Local;
            string refers = target is Range r ? "=" + QuotedSheet(r.Sheet.Name) + "!" + r.Address(true, true) : Convert.ToString(target);
            if (!refers.StartsWith("=")) refers = "=" + refers;
            List.RemoveAll(n => string.Equals(n.LocalName, text, StringComparison.OrdinalIgnoreCase));
            var name = new Name(this, _book, _sheet, text, refers) { Visible = Visible == null || Convert.ToBoolean(Visible) };
            List.Add(name);
            _book.Saved = false;
            return name;
        }

        internal static string QuotedSheet(string name) =>
            System.Text.RegularExpressions.Regex.IsMatch(name, @"^[A-Za-z_][A-Za-z0-9_.]*$") ? name : "'" + name.Replace("'", "''") + "'";

        internal void Remove(Name n) => List.Remove(n);

        public IEnumerator GetEnumerator() => All.GetEnumerator();
    }

    public class Name : _Name
    {
        private readonly Names _owner;
        private readonly Workbook _book;
        private readonly Worksheet _sheet;

        internal Name(Names owner, Workbook book, Worksheet sheet, string name, string refersTo)
        {
            _owner = owner; _book = book; _sheet = sheet; LocalName = name; RefersTo = refersTo;
        }

        internal string LocalName { get; private set; }

        /// <summary>Sheet-level names read as "Sheet!Name".</summary>
        internal override string FullName
        {
            get => _sheet == null ? LocalName : Names.QuotedSheet(_sheet.Name) + "!" + LocalName;
            set => LocalName = value;
        }
        public object Parent => (object)_sheet ?? _book;
        public Application Application => _book.Application;
        public string RefersTo { get; set; }
        public string RefersToLocal { get => RefersTo; set => RefersTo = value; }
        public object RefersToR1C1 { get => RefersTo; set => RefersTo = Convert.ToString(value); }
        public string Value { get => RefersTo; set => RefersTo = value; }
        public bool Visible { get; set; } = true;
        public string Comment { get; set; } = "";
        public int Index => _owner.List.IndexOf(this) + 1;

        public Range RefersToRange => RefersToRangeOrNull() ?? throw new COMException("Exception from HRESULT: 0x800A03EC");

        internal Range RefersToRangeOrNull()
        {
            string text = (RefersTo ?? "").TrimStart('=');
            if (text.Length == 0 || text.StartsWith("\"") || text.StartsWith("{") || text.Contains("#REF!")) return null;
            if (double.TryParse(text, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out _)) return null;
            var home = _sheet ?? _book.ActiveSheetInternal ?? (_book.SheetList.Count > 0 ? _book.SheetList[0] : null);
            if (home == null) return null;
            try { return Excel.Range.Parse(home, text); } catch (COMException) { return null; }
        }

        public void Delete() { _owner.Remove(this); _book.Saved = false; }
    }
}

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>Holds the Name member of a defined name (a member can't share its class's name in C#).</summary>
    public abstract class _Name
    {
        internal abstract string FullName { get; set; }
        public string Name { get => FullName; set => FullName = value; }
        public string NameLocal { get => FullName; set => FullName = value; }
    }
}

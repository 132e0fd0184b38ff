// Stands in for Microsoft Excel's workbooks: in-memory workbooks with their sheets, names, windows
// and custom XML parts, saved to and opened from a simple XML file form of this stand-in.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    public delegate void WorkbookEvents_SheetSelectionChangeEventHandler(object Sh, Range Target);
    public delegate void WorkbookEvents_SheetChangeEventHandler(object Sh, Range Target);
    public delegate void WorkbookEvents_SheetActivateEventHandler(object Sh);
    public delegate void WorkbookEvents_SheetCalculateEventHandler(object Sh);
    public delegate void WorkbookEvents_BeforeCloseEventHandler(ref bool Cancel);
    public delegate void WorkbookEvents_BeforeSaveEventHandler(bool SaveAsUI, ref bool Cancel);

    public class Workbooks : IEnumerable
    {
        internal readonly List<Workbook> List = new List<Workbook>();
        private int _nextBook = 1;

        internal Workbooks(Application app) { Application = app; }

        public Application Application { get; }
        public object Parent => Application;
        public int Count => List.Count;

        /// <summary>1-based index or workbook name; a missing one is error 9 (subscript out of range), as VB's Err.Number sees it.</summary>
        public Workbook this[object Index]
        {
            get
            {
                if (Index is string s)
                    return List.Find(w => string.Equals(w.Name, s, StringComparison.OrdinalIgnoreCase)
                                          || string.Equals(System.IO.Path.GetFileNameWithoutExtension(w.Name), s, StringComparison.OrdinalIgnoreCase))
                           ?? throw new COMException("Subscript out of range", unchecked((int)0x800A0009));
                int i = Convert.ToInt32(Index);
                if (i < 1 || i > List.Count) throw new COMException("Subscript out of range", unchecked((int)0x800A0009));
                return List[i - 1];
            }
        }

        /// <summary>A new workbook with one sheet, or a copy of the template file's workbook.</summary>
        public Workbook Add(object Template = null)
        {
            Workbook wb;
            if (Template is string path && path.Length > 0)
            {
                wb = WorkbookFile.Load(Application, path);
                wb.Name = System.IO.Path.GetFileNameWithoutExtension(path) + _nextBook++;
                wb.Saved = false;
                wb.FullNameValue = null;
            }
            else
            {
                wb = new Workbook(Application, "Book" + _nextBook++);
                wb.SetActive(wb.AddSheet(null, null));
            }
            List.Add(wb);
            Application.OnNewWorkbook(wb);
            wb.Activate();
            return wb;
        }

        internal Workbook AddEmpty()
        {
            var wb = new Workbook(Application, "Book" + _nextBook++);
            List.Add(wb);
            return wb;
        }

        public Workbook Open(string Filename, object UpdateLinks = null, object ReadOnly = null, object Format = null,
            object Password = null, object WriteResPassword = null, object IgnoreReadOnlyRecommended = null, object Origin = null,
            object Delimiter = null, object Editable = null, object Notify = null, object Converter = null, object AddToMru = null,
            object Local = null, object CorruptLoad = null)
        {
            string full = System.IO.Path.GetFullPath(Filename);
            var open = List.Find(w => string.Equals(w.FullName, full, StringComparison.OrdinalIgnoreCase));
            if (open != null) { open.Activate(); return open; }
            var wb = WorkbookFile.Load(Application, full);
            wb.ReadOnly = ReadOnly != null && Convert.ToBoolean(ReadOnly);
            List.Add(wb);
            // As in Excel, WorkbookOpen is raised with the opened book active.
            wb.Activate();
            Application.OnWorkbookOpen(wb);
            return wb;
        }

        public void Close()
        {
            foreach (var wb in List.ToArray()) wb.Close();
        }

        public IEnumerator GetEnumerator() => List.ToArray().GetEnumerator();
    }

    public class _Workbook
    {
        internal readonly List<Worksheet> SheetList = new List<Worksheet>();
        internal string FullNameValue;
        private Worksheet _active;
        private readonly Window _window;
        private int _nextSheet = 1;

        internal _Workbook(Application app, string name)
        {
            Application = app;
            Name = name;
            Names = new Names((Workbook)this);
            CustomXMLParts = new Office.Core.CustomXMLParts(this);
            _window = new Window((Workbook)this);
            PublishObjects = new PublishObjects((Workbook)this);
        }

        public Application Application { get; }
        public Application Parent => Application;
        public string Name { get; internal set; }
        public string FullName => FullNameValue ?? Name;
        public string Path => FullNameValue == null ? "" : System.IO.Path.GetDirectoryName(FullNameValue);
        public string CodeName => "ThisWorkbook";
        public bool Saved { get; set; } = true;
        public bool ReadOnly { get; internal set; }
        public XlFileFormat FileFormat { get; internal set; } = XlFileFormat.xlOpenXMLWorkbook;
        public bool IsAddin { get; set; }
        public Names Names { get; }
        public PivotCaches PivotCaches() => _pivotCaches ?? (_pivotCaches = new PivotCaches((Workbook)this));
        private PivotCaches _pivotCaches;
        public Connections Connections { get; } = new Connections();
        public Charts Charts { get; } = new Charts();
        public bool ShowPivotTableFieldList { get; set; } = true;
        public Office.Core.CustomXMLParts CustomXMLParts { get; }
        public PublishObjects PublishObjects { get; }
        public Sheets Worksheets => new Sheets((Workbook)this, SheetList);
        public Sheets Sheets => Worksheets;
        public object ActiveSheet => _active;
        public Worksheet ActiveSheetInternal => _active;
        public Windows Windows => new Windows { _window };
        public IDictionary<string, object> BuiltinDocumentProperties { get; } = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        public Office.Core.DocumentProperties CustomDocumentProperties { get; } = new Office.Core.DocumentProperties();

        /// <summary>There is no VBA project in this stand-in.</summary>
        public object VBProject => throw new COMException("Programmatic access to Visual Basic Project is not trusted");

        internal Worksheet AddSheet(Worksheet before, Worksheet after, string name = null)
        {
            while (name == null)
            {
                string candidate = "Sheet" + _nextSheet++;
                if (SheetList.Find(s => string.Equals(s.Name, candidate, StringComparison.OrdinalIgnoreCase)) == null) name = candidate;
            }
            var ws = new Worksheet((Workbook)this, name);
            int at = before != null ? SheetList.IndexOf(before) : after != null ? SheetList.IndexOf(after) + 1 : (SheetList.Count == 0 ? 0 : SheetList.IndexOf(_active));
            if (at < 0) at = SheetList.Count;
            SheetList.Insert(at, ws);
            Saved = false;
            return ws;
        }

        internal void SetActive(Worksheet ws)
        {
            if (_active == ws) return;
            var old = _active;
            _active = ws;
            if (Application.ActiveWorkbook == this && ws != null) Application.OnSheetActivate(ws, old);
        }

        internal void RemoveSheet(Worksheet ws)
        {
            int i = SheetList.IndexOf(ws);
            SheetList.Remove(ws);
            if (_active == ws) _active = SheetList.Count == 0 ? null : SheetList[Math.Max(0, i - 1)];
            Saved = false;
        }

        public void Activate() => Application.Activate((Workbook)this);

        public void Save()
        {
            if (FullNameValue == null) { SaveAs(System.IO.Path.Combine(Environment.CurrentDirectory, Name + ".xlsx")); return; }
            if (Application.OnBeforeSave((Workbook)this, false)) return;
            WorkbookFile.Save((Workbook)this, FullNameValue);
            Saved = true;
            Application.OnAfterSave((Workbook)this);
        }

        public void SaveAs(object Filename = null, object FileFormat = null, object Password = null, object WriteResPassword = null,
            object ReadOnlyRecommended = null, object CreateBackup = null, XlSaveAsAccessMode AccessMode = XlSaveAsAccessMode.xlNoChange,
            object ConflictResolution = null, object AddToMru = null, object TextCodepage = null, object TextVisualLayout = null, object Local = null)
        {
            string path = System.IO.Path.GetFullPath(Convert.ToString(Filename ?? Name));
            if (Application.OnBeforeSave((Workbook)this, true)) return;
            if (File.Exists(path) && Application.DisplayAlerts == false) File.Delete(path);
            if (FileFormat != null) this.FileFormat = (XlFileFormat)Convert.ToInt32(FileFormat);
            WorkbookFile.Save((Workbook)this, path);
            FullNameValue = path;
            Name = System.IO.Path.GetFileName(path);
            Saved = true;
            Application.OnAfterSave((Workbook)this);
        }

        public void SaveCopyAs(object Filename) => WorkbookFile.Save((Workbook)this, System.IO.Path.GetFullPath(Convert.ToString(Filename)));

        public void Close(object SaveChanges = null, object Filename = null, object RouteWorkbook = null)
        {
            if (!Application.Workbooks.List.Contains((Workbook)this)) return;
            if (Application.OnBeforeClose((Workbook)this)) return;
            if (SaveChanges != null && Convert.ToBoolean(SaveChanges))
            {
                if (Filename != null) SaveAs(Filename); else Save();
            }
            var list = Application.Workbooks.List;
            int i = list.IndexOf((Workbook)this);
            list.Remove((Workbook)this);
            if (Application.ActiveWorkbook == this)
                Application.Activate(list.Count == 0 ? null : list[Math.Max(0, i - 1)]);
        }

        /// <summary>Writes the workbook's sheets as a simple PDF document.</summary>
        public void ExportAsFixedFormat(XlFixedFormatType Type, object Filename = null, object Quality = null, object IncludeDocProperties = null,
            object IgnorePrintAreas = null, object From = null, object To = null, object OpenAfterPublish = null, object FixedFormatExtClassPtr = null)
            => SimpleExport.WritePdf(Convert.ToString(Filename), SheetList);

        public void Protect(object Password = null, object Structure = null, object Windows = null) { ProtectStructure = true; }
        public void Unprotect(object Password = null) { ProtectStructure = false; }
        public bool ProtectStructure { get; private set; }

        public event WorkbookEvents_SheetSelectionChangeEventHandler SheetSelectionChange;
        public event WorkbookEvents_SheetChangeEventHandler SheetChange;
        public event WorkbookEvents_SheetActivateEventHandler SheetActivate;
        public event WorkbookEvents_SheetCalculateEventHandler SheetCalculate;
        public event WorkbookEvents_BeforeCloseEventHandler BeforeClose;
        public event WorkbookEvents_BeforeSaveEventHandler BeforeSave;

        internal void OnSheetSelectionChange(Worksheet sh, Range target) => _Application.Raise(SheetSelectionChange, h => h(sh, target));
        internal void OnSheetChange(Worksheet sh, Range target) => _Application.Raise(SheetChange, h => h(sh, target));
        internal void OnSheetActivate(Worksheet sh) => _Application.Raise(SheetActivate, h => h(sh));
        internal void OnSheetCalculate(Worksheet sh) => _Application.Raise(SheetCalculate, h => h(sh));
        internal bool OnBeforeClose(bool cancel) { _Application.Raise(BeforeClose, h => h(ref cancel)); return cancel; }
        internal bool OnBeforeSave(bool saveAsUI, bool cancel) { _Application.Raise(BeforeSave, h => h(saveAsUI, ref cancel)); return cancel; }
    }

    public class Workbook : _WorkbookSheetIndex
    {
        internal Workbook(Application app, string name) : base(app, name) { }

        /// <summary>CustomXMLParts(i), as late-bound callers reach it by reflection.</summary>
        [System.Runtime.CompilerServices.IndexerName("CustomXMLParts")]
        public new Office.Core.CustomXMLPart this[object Index] => CustomXMLParts[Index];
    }

    /// <summary>Worksheets(i), as late-bound callers reach it by reflection.</summary>
    public class _WorkbookSheetIndex : _Workbook
    {
        internal _WorkbookSheetIndex(Application app, string name) : base(app, name) { }

        [System.Runtime.CompilerServices.IndexerName("Worksheets")]
        public object this[object Index] => Worksheets[Index];
    }

    /// <summary>A set of sheets of one workbook: the workbook's Worksheets/Sheets, or a selection of them by an array of names.</summary>
    public class Sheets : IEnumerable
    {
        private readonly Workbook _book;
        private readonly List<Worksheet> _sheets;

        internal Sheets(Workbook book, List<Worksheet> sheets) { _book = book; _sheets = sheets; }

        public Workbook Parent => _book;
        public Application Application => _book.Application;
        public int Count => _sheets.Count;

        /// <summary>1-based index, sheet name, or an array of them (a selection of sheets).</summary>
        public object this[object Index]
        {
            get
            {
                if (Index is Array arr && !(Index is string))
                {
                    var sel = new List<Worksheet>();
                    foreach (var o in arr) sel.Add(Find(o));
                    return new Sheets(_book, sel);
                }
                return Find(Index);
            }
        }

        // A missing sheet is error 9 (subscript out of range), as VB's Err.Number sees it.
        private Worksheet Find(object index)
        {
            if (index is string s)
                return _sheets.Find(w => string.Equals(w.Name, s, StringComparison.OrdinalIgnoreCase))
                       ?? throw new COMException("Subscript out of range", unchecked((int)0x800A0009));
            int i = Convert.ToInt32(index);
            if (i < 1 || i > _sheets.Count) throw new COMException("Subscript out of range", unchecked((int)0x800A0009));
            return _sheets[i - 1];
        }

        public object Add(object Before = null, object After = null, object Count = null, object Type = null)
        {
            int n = Count == null ? 1 : Convert.ToInt32(Count);
            Worksheet ws = null;
            for (int i = 0; i < n; i++)
            {
                ws = _book.AddSheet(Before as Worksheet, After as Worksheet);
                _book.Application.OnWorkbookNewSheet(_book, ws);
            }
            ws.Activate();
            return ws;
        }

        /// <summary>Copies the sheets before/after a sheet, or, with neither, into a new workbook that becomes active.</summary>
        public void Copy(object Before = null, object After = null)
        {
            Workbook target;
            Worksheet before = Before as Worksheet, after = After as Worksheet;
            if (before == null && after == null) target = _book.Application.Workbooks.AddEmpty();
            else target = (before ?? after).Parent;
            Worksheet last = null;
            foreach (var s in _sheets.ToArray())
            {
                last = s.CopyInto(target, before, after);
                if (after != null) after = last;
            }
            if (before == null && After == null) target.Activate();
            last?.Activate();
        }

        public void Delete() { foreach (var s in _sheets.ToArray()) s.Delete(); }
        public void Select(object Replace = null) { if (_sheets.Count > 0) _sheets[0].Activate(); }
        public IEnumerator GetEnumerator() => _sheets.ToArray().GetEnumerator();
    }

    public class Window
    {
        internal Window(Workbook wb) { Parent = wb; }
        public Workbook Parent { get; }
        public Application Application => Parent.Application;
        public string Caption { get => Parent.Name; set { } }
        public bool Visible { get; set; } = true;
        public int Hwnd => 0;
        public int Index => 1;
        public double Zoom { get; set; } = 100;
        public bool DisplayGridlines { get; set; } = true;
        public bool DisplayHeadings { get; set; } = true;
        public bool DisplayWorkbookTabs { get; set; } = true;
        public bool FreezePanes { get; set; }
        public int SplitRow { get; set; }
        public int SplitColumn { get; set; }
        public int ScrollRow { get; set; } = 1;
        public int ScrollColumn { get; set; } = 1;
        public double Width { get; set; } = 800;
        public double Height { get; set; } = 600;
        public double Left { get; set; }
        public double Top { get; set; }
        private XlWindowState _state = XlWindowState.xlMaximized;
        public XlWindowState WindowState { get => _state; set { _state = value; Parent.Application.OnWindowResize(Parent, this); } }
        public object ActiveSheet => Parent.ActiveSheet;
        public Range ActiveCell => Parent.ActiveSheetInternal?.ActiveCellRange;
        public Range VisibleRange => Parent.ActiveSheetInternal?.Range["A1:Z40"];
        public void Activate() => Parent.Activate();
    }

    public class Windows : List<Window>
    {
        public new Window this[int Index] => base[Index - 1];
        public Window this[object Index] => base[Convert.ToInt32(Index) - 1];
    }

    public class PublishObjects : IEnumerable
    {
        private readonly List<PublishObject> _list = new List<PublishObject>();
        internal PublishObjects(Workbook wb) { Parent = wb; }
        public Workbook Parent { get; }
        public int Count => _list.Count;

        public PublishObject Add(XlSourceType SourceType, string Filename, object Sheet = null, object Source = null,
            object HtmlType = null, object DivID = null, object Title = null)
        {
            var p = new PublishObject(Parent, Filename, Convert.ToString(Sheet), Convert.ToString(Title));
            _list.Add(p);
            return p;
        }

        public IEnumerator GetEnumerator() => _list.GetEnumerator();
    }

    /// <summary>Publishes a sheet as a plain HTML table.</summary>
    public class PublishObject
    {
        private readonly Workbook _book;
        internal PublishObject(Workbook book, string file, string sheet, string title) { _book = book; Filename = file; Sheet = sheet; Title = title; }
        public string Filename { get; set; }
        public string Sheet { get; }
        public string Title { get; set; }
        public void Publish(object Create = null) =>
            SimpleExport.WriteHtml(Filename, string.IsNullOrEmpty(Sheet) ? _book.SheetList : new List<Worksheet> { (Worksheet)_book.Worksheets[Sheet] }, Title);
    }
}

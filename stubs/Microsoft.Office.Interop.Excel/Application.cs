// Stands in for Microsoft Excel (the host program behind its interop assembly): a plain in-memory
// application with workbooks, sheets, ranges and names that keeps what the code writes and gives it
// back, raises the application events, and saves/opens workbooks in a simple XML form of its own.
// CreateObject("Excel.Application") finds it by its ProgId.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    public delegate void AppEvents_NewWorkbookEventHandler(Workbook Wb);
    public delegate void AppEvents_WorkbookOpenEventHandler(Workbook Wb);
    public delegate void AppEvents_WorkbookActivateEventHandler(Workbook Wb);
    public delegate void AppEvents_WorkbookDeactivateEventHandler(Workbook Wb);
    public delegate void AppEvents_WorkbookBeforeCloseEventHandler(Workbook Wb, ref bool Cancel);
    public delegate void AppEvents_WorkbookBeforeSaveEventHandler(Workbook Wb, bool SaveAsUI, ref bool Cancel);
    public delegate void AppEvents_WorkbookAfterSaveEventHandler(Workbook Wb, bool Success);
    public delegate void AppEvents_WorkbookNewSheetEventHandler(Workbook Wb, object Sh);
    public delegate void AppEvents_SheetActivateEventHandler(object Sh);
    public delegate void AppEvents_SheetDeactivateEventHandler(object Sh);
    public delegate void AppEvents_SheetChangeEventHandler(object Sh, Range Target);
    public delegate void AppEvents_SheetSelectionChangeEventHandler(object Sh, Range Target);
    public delegate void AppEvents_SheetCalculateEventHandler(object Sh);
    public delegate void AppEvents_WindowResizeEventHandler(Workbook Wb, Window Wn);
    public delegate void AppEvents_WindowActivateEventHandler(Workbook Wb, Window Wn);
    public delegate void AppEvents_AfterCalculateEventHandler();

    /// <summary>What an Excel application holds; Application is the class code creates.</summary>
    public class _Application
    {
        internal static Application Running;

        internal _Application()
        {
            Workbooks = new Workbooks((Application)this);
            Running = (Application)this;
        }

        public Application Application => (Application)this;
        public object Parent => this;
        public Workbooks Workbooks { get; }
        public Workbook ActiveWorkbook { get; internal set; }
        public object ActiveSheet => ActiveWorkbook?.ActiveSheet;
        public Window ActiveWindow => ActiveWorkbook?.Windows[1];
        public Range ActiveCell => (ActiveSheet as Worksheet)?.ActiveCellRange;
        public object Selection => (ActiveSheet as Worksheet)?.SelectionRange;
        public Sheets Worksheets => ActiveWorkbook?.Worksheets;
        public Sheets Sheets => ActiveWorkbook?.Sheets;
        public Names Names => ActiveWorkbook?.Names;
        public Range Cells => ((Worksheet)ActiveSheet).Cells;
        public Range Rows => ((Worksheet)ActiveSheet).Rows;
        public Range Columns => ((Worksheet)ActiveSheet).Columns;
        public RangeIndexer Range => new RangeIndexer(() => (Worksheet)ActiveSheet);
        public Windows Windows
        {
            get
            {
                var w = new Windows();
                foreach (Workbook wb in Workbooks) w.Add(wb.Windows[1]);
                return w;
            }
        }

        public string Name => "Microsoft Excel";
        public string ProductCode => "{90160000-000F-0000-0000-0000000FF1CE}";

        /// <summary>Selects a range (or a defined name) and makes its sheet active.</summary>
        public void Goto(object Reference = null, object Scroll = null)
        {
            var r = Reference as Range ?? Excel.Range.Parse((Worksheet)ActiveSheet, Convert.ToString(Reference));
            r.Activate();
        }

        /// <summary>A reference or defined name gives its range; a number gives itself; there is no formula engine here, so other text comes back as Excel's #NAME? error value.</summary>
        public object Evaluate(object Name)
        {
            string text = Convert.ToString(Name).TrimStart('=');
            if (double.TryParse(text, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out var d)) return d;
            try { return Excel.Range.Parse((Worksheet)ActiveSheet, text); }
            catch (COMException) { return -2146826259; }
        }

        public string Version => "16.0";
        public int Build => 16130;
        public string OperatingSystem => Environment.OSVersion.ToString();
        public string Path => AppDomain.CurrentDomain.BaseDirectory;
        public string UserName { get; set; } = Environment.UserName;
        public string Caption { get; set; } = "Microsoft Excel";
        public int Hwnd => 0;
        public bool Visible { get; set; }
        public bool ScreenUpdating { get; set; } = true;
        public bool DisplayAlerts { get; set; } = true;
        public bool EnableEvents { get; set; } = true;
        public bool Interactive { get; set; } = true;
        public bool Ready => true;
        public bool UserControl { get; set; }
        public bool DisplayStatusBar { get; set; } = true;
        public bool DisplayFormulaBar { get; set; } = true;
        public bool CutCopyMode { get; set; }
        public object StatusBar { get; set; } = false;
        public XlMousePointer Cursor { get; set; } = XlMousePointer.xlDefault;
        public XlCalculation Calculation { get; set; } = XlCalculation.xlCalculationAutomatic;
        public XlCalculationState CalculationState => XlCalculationState.xlDone;
        public XlWindowState WindowState { get; set; } = XlWindowState.xlNormal;
        public double Width { get; set; } = 800;
        public double Height { get; set; } = 600;
        public double Left { get; set; }
        public double Top { get; set; }
        public string DecimalSeparator { get; set; } = ".";
        public string ThousandsSeparator { get; set; } = ",";
        public bool UseSystemSeparators { get; set; } = true;
        public Office.Core.COMAddIns COMAddIns { get; } = new Office.Core.COMAddIns();
        public Office.Core.CommandBars CommandBars => _commandBars ?? (_commandBars = new Office.Core.CommandBars(this));
        private Office.Core.CommandBars _commandBars;
        public Office.Core.LanguageSettings LanguageSettings { get; } = new Office.Core.LanguageSettings();
        public AddIns AddIns { get; } = new AddIns();

        public object International(XlApplicationInternational Index)
        {
            var c = System.Globalization.CultureInfo.CurrentCulture;
            switch (Index)
            {
                case XlApplicationInternational.xlListSeparator: return c.TextInfo.ListSeparator;
                case XlApplicationInternational.xlDecimalSeparator: return c.NumberFormat.NumberDecimalSeparator;
                case XlApplicationInternational.xlThousandsSeparator: return c.NumberFormat.NumberGroupSeparator;
                case XlApplicationInternational.xlDateSeparator: return c.DateTimeFormat.DateSeparator;
                case XlApplicationInternational.xlCountryCode:
                case XlApplicationInternational.xlCountrySetting: return 1;
                default: return null;
            }
        }

        public void Calculate()
        {
            foreach (Workbook wb in Workbooks)
                foreach (Worksheet ws in wb.Worksheets) ws.Calculate();
            if (EnableEvents) Raise(AfterCalculate, h => h());
        }

        public void CalculateFull() => Calculate();
        public void CalculateFullRebuild() => Calculate();

        public void Quit()
        {
            foreach (Workbook wb in new List<Workbook>(Workbooks.List)) wb.Close(false);
            if (Running == this) Running = null;
        }

        public Range Intersect(Range Arg1, Range Arg2, params object[] more) => Excel.Range.Intersect(Arg1, Arg2);

        public Range Union(Range Arg1, Range Arg2, params object[] more)
        {
            var r = Excel.Range.Union(Arg1, Arg2);
            foreach (var m in more) if (m is Range mr) r = Excel.Range.Union(r, mr);
            return r;
        }

        /// <summary>Converts the cell references of a formula between the A1 and R1C1 styles.</summary>
        public object ConvertFormula(object Formula, XlReferenceStyle FromReferenceStyle, object ToReferenceStyle = null, object ToAbsolute = null, object RelativeTo = null)
        {
            var to = ToReferenceStyle == null ? FromReferenceStyle : (XlReferenceStyle)Convert.ToInt32(ToReferenceStyle);
            string text = Convert.ToString(Formula);
            if (FromReferenceStyle == to) return text;
            if (FromReferenceStyle == XlReferenceStyle.xlR1C1)
                return System.Text.RegularExpressions.Regex.Replace(text, @"R(\d+)C(\d+)", m =>
                    "$" + Excel.Range.ColumnLetters(int.Parse(m.Groups[2].Value)) + "$" + m.Groups[1].Value);
            return System.Text.RegularExpressions.Regex.Replace(text, @"\$?([A-Za-z]{1,3})\$?(\d+)", m =>
                "R" + m.Groups[2].Value + "C" + Excel.Range.ColumnNumber(m.Groups[1].Value));
        }

        /// <summary>There is no user to ask here: the prompt answers with its default, or False (cancel) without one.</summary>
        public object InputBox(string Prompt, object Title = null, object Default = null, object Left = null, object Top = null, object HelpFile = null, object HelpContextID = null, object Type = null)
            => Default ?? (object)false;

        /// <summary>There are no macros in this stand-in.</summary>
        public object Run(object Macro, params object[] args) =>
            throw new COMException("The macro '" + Macro + "' cannot be found.");

        public event AppEvents_NewWorkbookEventHandler NewWorkbook;
        public event AppEvents_WorkbookOpenEventHandler WorkbookOpen;
        public event AppEvents_WorkbookActivateEventHandler WorkbookActivate;
        public event AppEvents_WorkbookDeactivateEventHandler WorkbookDeactivate;
        public event AppEvents_WorkbookBeforeCloseEventHandler WorkbookBeforeClose;
        public event AppEvents_WorkbookBeforeSaveEventHandler WorkbookBeforeSave;
        public event AppEvents_WorkbookAfterSaveEventHandler WorkbookAfterSave;
        public event AppEvents_WorkbookNewSheetEventHandler WorkbookNewSheet;
        public event AppEvents_SheetActivateEventHandler SheetActivate;
        public event AppEvents_SheetDeactivateEventHandler SheetDeactivate;
        public event AppEvents_SheetChangeEventHandler SheetChange;
        public event AppEvents_SheetSelectionChangeEventHandler SheetSelectionChange;
        public event AppEvents_SheetCalculateEventHandler SheetCalculate;
        public event AppEvents_WindowResizeEventHandler WindowResize;
        public event AppEvents_WindowActivateEventHandler WindowActivate;
        public event AppEvents_AfterCalculateEventHandler AfterCalculate;

        /// <summary>Calls each handler of an event as Excel does: one that fails stops neither the others nor Excel's own action.</summary>
        internal static void Raise<T>(T handlers, Action<T> call) where T : Delegate
        {
            if (handlers != null) foreach (T h in handlers.GetInvocationList()) try { call(h); } catch (Exception) { }
        }

        internal void OnNewWorkbook(Workbook wb) { if (EnableEvents) Raise(NewWorkbook, h => h(wb)); }
        internal void OnWorkbookOpen(Workbook wb) { if (EnableEvents) Raise(WorkbookOpen, h => h(wb)); }
        internal void OnWorkbookNewSheet(Workbook wb, Worksheet sh) { if (EnableEvents) Raise(WorkbookNewSheet, h => h(wb, sh)); }
        internal void OnWindowResize(Workbook wb, Window wn) { if (EnableEvents) Raise(WindowResize, h => h(wb, wn)); }

        internal void Activate(Workbook wb)
        {
            if (ActiveWorkbook == wb) return;
            var old = ActiveWorkbook;
            ActiveWorkbook = wb;
            if (!EnableEvents) return;
            if (old != null) Raise(WorkbookDeactivate, h => h(old));
            if (wb != null)
            {
                Raise(WorkbookActivate, h => h(wb));
                Raise(WindowActivate, h => h(wb, wb.Windows[1]));
            }
        }

        internal bool OnBeforeClose(Workbook wb)
        {
            bool cancel = false;
            if (EnableEvents) { Raise(WorkbookBeforeClose, h => h(wb, ref cancel)); cancel = wb.OnBeforeClose(cancel); }
            return cancel;
        }

        internal bool OnBeforeSave(Workbook wb, bool saveAsUI)
        {
            bool cancel = false;
            if (EnableEvents) { Raise(WorkbookBeforeSave, h => h(wb, saveAsUI, ref cancel)); cancel = wb.OnBeforeSave(saveAsUI, cancel); }
            return cancel;
        }

        internal void OnAfterSave(Workbook wb) { if (EnableEvents) Raise(WorkbookAfterSave, h => h(wb, true)); }

        internal void OnSheetActivate(Worksheet sh, Worksheet old)
        {
            if (!EnableEvents) return;
            if (old != null) { Raise(SheetDeactivate, h => h(old)); }
            Raise(SheetActivate, h => h(sh));
            sh.Parent.OnSheetActivate(sh);
        }

        internal void OnSheetChange(Worksheet sh, Range target)
        {
            if (!EnableEvents) return;
            Raise(SheetChange, h => h(sh, target));
            sh.Parent.OnSheetChange(sh, target);
        }

        internal void OnSheetSelectionChange(Worksheet sh, Range target)
        {
            if (!EnableEvents) return;
            Raise(SheetSelectionChange, h => h(sh, target));
            sh.Parent.OnSheetSelectionChange(sh, target);
        }

        internal void OnSheetCalculate(Worksheet sh)
        {
            if (!EnableEvents) return;
            Raise(SheetCalculate, h => h(sh));
            sh.Parent.OnSheetCalculate(sh);
        }
    }

    [ComVisible(true)]
    [ProgId("Excel.Application")]
    [Guid("00024500-0000-0000-C000-000000000046")]
    public class Application : _Application
    {
        public Application() { }
    }

    [ProgId("Excel.Application.16")]
    public class ApplicationClass : Application { }

    /// <summary>The global members (Range, Cells, ActiveSheet, ...) of the running application.</summary>
    public class Global
    {
        protected static Application App => _Application.Running ?? new Application();
        public Application Application => App;
        public Workbooks Workbooks => App.Workbooks;
        public Workbook ActiveWorkbook => App.ActiveWorkbook;
        public object ActiveSheet => App.ActiveSheet;
        public Range ActiveCell => App.ActiveCell;
        public Window ActiveWindow => App.ActiveWindow;
        public object Selection => App.Selection;
        public Sheets Worksheets => App.Worksheets;
        public Sheets Sheets => App.Sheets;
        public Names Names => App.Names;
        public Range Cells => App.Cells;
        public RangeIndexer Range => App.Range;
        public Range Intersect(Range Arg1, Range Arg2) => App.Intersect(Arg1, Arg2);
        public Range Union(Range Arg1, Range Arg2) => App.Union(Arg1, Arg2);
    }

    public class GlobalClass : Global { }

    public class AddIns : System.Collections.IEnumerable
    {
        public int Count => 0;
        public System.Collections.IEnumerator GetEnumerator() { yield break; }
    }
}

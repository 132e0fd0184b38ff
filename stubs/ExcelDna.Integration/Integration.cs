// Stands in for Excel-DNA's integration library (the loader that hosts an .xll add-in inside Excel):
// the add-in interface, the function/argument attributes, Excel's error values and references, and
// the host services, here handed to the in-memory Excel stand-in. A host example creates the
// add-in class and calls AutoOpen, as the loader would.
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Threading;
using Excel = Microsoft.Office.Interop.Excel;

namespace ExcelDna.Integration
{
    public interface IExcelAddIn
    {
        void AutoOpen();
        void AutoClose();
    }

    [AttributeUsage(AttributeTargets.Method)]
    public class ExcelFunctionAttribute : Attribute
    {
        public ExcelFunctionAttribute() { }
        public ExcelFunctionAttribute(string description) { Description = description; }
        public string Name;
        public string Description;
        public string Category;
        public string HelpTopic;
        public bool IsVolatile;
        public bool IsHidden;
        public bool IsExceptionSafe;
        public bool IsMacroType;
        public bool IsThreadSafe;
        public bool IsClusterSafe;
        public bool ExplicitRegistration;
    }

    [AttributeUsage(AttributeTargets.Parameter | AttributeTargets.ReturnValue)]
    public class ExcelArgumentAttribute : Attribute
    {
        public ExcelArgumentAttribute() { }
        public ExcelArgumentAttribute(string description) { Description = description; }
        public string Name;
        public string Description;
        public bool AllowReference;
    }

    public enum ExcelError
    {
        ExcelErrorNull = 0, ExcelErrorDiv0 = 7, ExcelErrorValue = 15, ExcelErrorRef = 23,
        ExcelErrorName = 29, ExcelErrorNum = 36, ExcelErrorNA = 42, ExcelErrorGettingData = 43
    }

    /// <summary>The value of an argument the user left out.</summary>
    public sealed class ExcelMissing
    {
        public static readonly ExcelMissing Value = new ExcelMissing();
        private ExcelMissing() { }
    }

    /// <summary>The value of an empty cell.</summary>
    public sealed class ExcelEmpty
    {
        public static readonly ExcelEmpty Value = new ExcelEmpty();
        private ExcelEmpty() { }
    }

    /// <summary>A block of cells (0-based rows and columns) on a sheet; the sheet is the active one here.</summary>
    public class ExcelReference
    {
        public ExcelReference(int row, int column) : this(row, row, column, column) { }
        public ExcelReference(int rowFirst, int rowLast, int columnFirst, int columnLast) : this(rowFirst, rowLast, columnFirst, columnLast, IntPtr.Zero) { }
        public ExcelReference(int rowFirst, int rowLast, int columnFirst, int columnLast, IntPtr sheetId)
        {
            RowFirst = rowFirst; RowLast = rowLast; ColumnFirst = columnFirst; ColumnLast = columnLast; SheetId = sheetId;
        }
        public int RowFirst { get; }
        public int RowLast { get; }
        public int ColumnFirst { get; }
        public int ColumnLast { get; }
        public IntPtr SheetId { get; }

        internal Excel.Range ToRange()
        {
            var ws = (Excel.Worksheet)((Excel.Application)ExcelDnaUtil.Application).ActiveSheet;
            return ws.Range[ws.Cells[RowFirst + 1, ColumnFirst + 1], ws.Cells[RowLast + 1, ColumnLast + 1]];
        }

        public object GetValue() => ToRange().Value;
        public bool SetValue(object value) { ToRange().Value = value; return true; }
    }

    public static class ExcelDnaUtil
    {
        /// <summary>The Excel application hosting the add-in: the running Excel stand-in.</summary>
        public static object Application => new Excel.GlobalClass().Application;

        /// <summary>The .xll the add-in was loaded from: it sits beside the add-in's assemblies.</summary>
        public static string XllPath => Path.Combine(Path.GetDirectoryName(typeof(ExcelDnaUtil).Assembly.Location), "ExcelDna.xll");

        public static bool IsInFunctionWizard() => false;
    }

    public delegate void ExcelAction();

    public static class ExcelAsyncUtil
    {
        public static void Initialize() { }
        public static void Uninitialize() { }

        /// <summary>Runs the action when Excel is ready for a macro: through the current synchronisation context, or at once without one.</summary>
        public static void QueueAsMacro(ExcelAction action)
        {
            var ctx = SynchronizationContext.Current;
            if (ctx != null) ctx.Post(_ => action(), null); else action();
        }

        public static void QueueAsMacro(SendOrPostCallback callback, object state) => QueueAsMacro(() => callback(state));
    }

    public static class ExcelIntegration
    {
        private static readonly Dictionary<string, MethodInfo> _functions = new Dictionary<string, MethodInfo>(StringComparer.OrdinalIgnoreCase);

        /// <summary>Registers worksheet functions under their ExcelFunction name (or method name).</summary>
        public static void RegisterMethods(List<MethodInfo> methods)
        {
            foreach (var m in methods)
            {
                var attr = m.GetCustomAttribute<ExcelFunctionAttribute>();
                _functions[attr?.Name ?? m.Name] = m;
            }
        }

        /// <summary>The registered worksheet functions, by name (what Excel's function list would show).</summary>
        public static IDictionary<string, MethodInfo> RegisteredFunctions => _functions;
    }

    public static class XlCall
    {
        public const int xlfReftext = 146;

        /// <summary>xlfReftext: the reference's text, A1 style when the flag is true, as "[Book]Sheet!$A$1".</summary>
        public static object Excel(int xlFunction, params object[] parameters)
        {
            if (xlFunction == xlfReftext && parameters.Length > 0 && parameters[0] is ExcelReference r)
            {
                var range = r.ToRange();
                bool a1 = parameters.Length > 1 && Convert.ToBoolean(parameters[1]);
                return range.Address(true, true, a1 ? Microsoft.Office.Interop.Excel.XlReferenceStyle.xlA1 : Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1, true);
            }
            throw new NotSupportedException("Excel function " + xlFunction + " is not available in this host.");
        }
    }
}

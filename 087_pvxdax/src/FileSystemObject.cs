/*
 * Finds files with Query, narrows them with text filter expressions, and reads the results by
 * index, and it also wraps the shell file operation API for copy, move and delete plus a
 * free-disk-space lookup. Query clears and refills the shared _query list and can sort it.
 * FilterList parses an expression such as "Size > 1000" into a column id and an operator id, then
 * removes every file that fails the test. Item and Count read whatever remains. Because each
 * filter works on the current list, successive FilterList calls combine as an AND, and a new Query
 * discards them all.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using Native = pvxdax.Native;
using System.Text.RegularExpressions;

namespace pvxdax
{
    public class FileSystemObject
    {
        /// <summary>
        /// Group 1 is a column name, group 2 holds one or two operator characters from !&lt;&gt;=,
        /// and group 3 is the rest of the line as the criteria. The match is not anchored, so any
        /// leading text is skipped. For "Size &gt;= 1000" the groups are Size, &gt;= and 1000.
        /// </summary>
        private const string FilterRegEx = @"\s*(DateTime|Extension|FileName|Name|Path|Size)\s*([!<>=]{1,2})\s*([^\r\n]+)";        
        /// <summary>
        /// Column ids 1 to 6 choose both how FilterCurrentRecords parses the criteria and which
        /// filter builder runs. Lookups ignore case.
        /// </summary>
        private static Dictionary<string, int> _columns = new(StringComparer.OrdinalIgnoreCase) { { "DateTime", 1 }, { "Extension", 2 }, { "FileName", 3 }, { "Name", 4 }, { "Path", 5 }, { "Size", 6 } };
        /// <summary>
        /// Operator ids run from 1 to 6, and &lt;&gt; and != both map to 2. A token not in the
        /// table, such as =&gt;, gets id 0, and FilterList then does nothing.
        /// </summary>
        private static Dictionary<string, int> _operators = new(StringComparer.OrdinalIgnoreCase) { { "=", 1 }, { "<>", 2 }, { "!=", 2 }, { ">", 3 }, { ">=", 4 }, { "<", 5 }, { "<=", 6 } };
        private List<FileInfo> _query = new();
        /// <summary>
        /// With ShowUI off, the shell operations run without confirmation prompts, error dialogs or
        /// progress display. Undo is allowed in both modes.
        /// </summary>
        private ushort GetFlags() => ShowUI ? (ushort)Native.FileOpFlags.FOF_ALLOWUNDO : (ushort)(Native.FileOpFlags.FOF_ALLOWUNDO | Native.FileOpFlags.FOF_NOCONFIRMATION | Native.FileOpFlags.FOF_NOERRORUI | Native.FileOpFlags.FOF_SILENT);
        private const string Wildcard = "*.*";
        private const char Delimiter = '\\';

        /// <summary>
        /// Each filter builder returns the predicate for files to remove, which is the negation of
        /// the requested operator. For = (1) it removes files whose value differs, and for &gt; (3)
        /// it removes those less than or equal. Unknown ids return null, which FilterCurrentRecords
        /// treats as no filter.
        /// </summary>
        private static Func<FileInfo, bool>? GetLastWriteTimeFilter(int operatorId, DateTime criteria)
        {
            Func<FileInfo, bool>? filter;
            switch (operatorId)
            {
                case 1:
                    filter = (f) => f.LastWriteTime != criteria;
                    break;
                case 2:
                    filter = (f) => f.LastWriteTime == criteria;
                    break;
                case 3:
                    filter = (f) => f.LastWriteTime <= criteria;
                    break;
                case 4:
                    filter = (f) => f.LastWriteTime < criteria;
                    break;
                case 5:
                    filter = (f) => f.LastWriteTime >= criteria;
                    break;
                case 6:
                    filter = (f) => f.LastWriteTime > criteria;
                    break;
                default:
                    filter = null;
                    break;
            }
            return filter;

        }

        /// <summary>
        /// Strings are compared under the current culture, ignoring case, so the ordering operators
        /// compare alphabetically. FileInfo.Extension includes the leading dot, so the criteria
        /// must include it too, for example ".txt".
        /// </summary>
        private static Func<FileInfo, bool>? GetExtensionFilter(int operatorId, string criteria)
        {
            Func<FileInfo, bool>? filter;
            switch (operatorId)
            {
                case 1:
                    filter = (f) => string.Compare(f.Extension, criteria, StringComparison.CurrentCultureIgnoreCase) != 0;
                    break;
                case 2:
                    filter = (f) => string.Compare(f.Extension, criteria, StringComparison.CurrentCultureIgnoreCase) == 0;
                    break;
                case 3:
                    filter = (f) => string.Compare(f.Extension, criteria, StringComparison.CurrentCultureIgnoreCase) <= 0;
                    break;
                case 4:
                    filter = (f) => string.Compare(f.Extension, criteria, StringComparison.CurrentCultureIgnoreCase) < 0;
                    break;
                case 5:
                    filter = (f) => string.Compare(f.Extension, criteria, StringComparison.CurrentCultureIgnoreCase) >= 0;
                    break;
                case 6:
                    filter = (f) => string.Compare(f.Extension, criteria, StringComparison.CurrentCultureIgnoreCase) > 0;
                    break;
                default:
                    filter = null;
                    break;
            }

            return filter;
        }

        /// <summary>
        /// Compares each file's full path against the criteria, so an equality test needs the
        /// complete path, not only the name.
        /// </summary>
        private static Func<FileInfo, bool>? GetFileNameFilter(int operatorId, string criteria)
        {
            Func<FileInfo, bool>? filter;
            switch (operatorId)
            {
                case 1:
                    filter = (f) => string.Compare(f.FullName, criteria, StringComparison.CurrentCultureIgnoreCase) != 0;
                    break;
                case 2:
                    filter = (f) => string.Compare(f.FullName, criteria, StringComparison.CurrentCultureIgnoreCase) == 0;
                    break;
                case 3:
                    filter = (f) => string.Compare(f.FullName, criteria, StringComparison.CurrentCultureIgnoreCase) <= 0;
                    break;
                case 4:
                    filter = (f) => string.Compare(f.FullName, criteria, StringComparison.CurrentCultureIgnoreCase) < 0;
                    break;
                case 5:
                    filter = (f) => string.Compare(f.FullName, criteria, StringComparison.CurrentCultureIgnoreCase) >= 0;
                    break;
                case 6:
                    filter = (f) => string.Compare(f.FullName, criteria, StringComparison.CurrentCultureIgnoreCase) > 0;
                    break;
                default:
                    filter = null;
                    break;
            }

            return filter;
        }

        private static Func<FileInfo, bool>? GetNameFilter(int operatorId, string criteria)
        {
            Func<FileInfo, bool>? filter;
            switch (operatorId)
            {
                case 1:
                    filter = (f) => string.Compare(f.Name, criteria, StringComparison.CurrentCultureIgnoreCase) != 0;
                    break;
                case 2:
                    filter = (f) => string.Compare(f.Name, criteria, StringComparison.CurrentCultureIgnoreCase) == 0;
                    break;
                case 3:
                    filter = (f) => string.Compare(f.Name, criteria, StringComparison.CurrentCultureIgnoreCase) <= 0;
                    break;
                case 4:
                    filter = (f) => string.Compare(f.Name, criteria, StringComparison.CurrentCultureIgnoreCase) < 0;
                    break;
                case 5:
                    filter = (f) => string.Compare(f.Name, criteria, StringComparison.CurrentCultureIgnoreCase) >= 0;
                    break;
                case 6:
                    filter = (f) => string.Compare(f.Name, criteria, StringComparison.CurrentCultureIgnoreCase) > 0;
                    break;
                default:
                    filter = null;
                    break;
            }

            return filter;
        }

        /// <summary>
        /// Compares the containing directory name. string.Compare orders a null DirectoryName
        /// before any non-null string.
        /// </summary>
        private static Func<FileInfo, bool>? GetPathFilter(int operatorId, string criteria)
        {
            Func<FileInfo, bool>? filter;
            switch (operatorId)
            {
                case 1:
                    filter = (f) => string.Compare(f.DirectoryName, criteria, StringComparison.CurrentCultureIgnoreCase) != 0;
                    break;
                case 2:
                    filter = (f) => string.Compare(f.DirectoryName, criteria, StringComparison.CurrentCultureIgnoreCase) == 0;
                    break;
                case 3:
                    filter = (f) => string.Compare(f.DirectoryName, criteria, StringComparison.CurrentCultureIgnoreCase) <= 0;
                    break;
                case 4:
                    filter = (f) => string.Compare(f.DirectoryName, criteria, StringComparison.CurrentCultureIgnoreCase) < 0;
                    break;
                case 5:
                    filter = (f) => string.Compare(f.DirectoryName, criteria, StringComparison.CurrentCultureIgnoreCase) >= 0;
                    break;
                case 6:
                    filter = (f) => string.Compare(f.DirectoryName, criteria, StringComparison.CurrentCultureIgnoreCase) > 0;
                    break;
                default:
                    filter = null;
                    break;
            }
            return filter;
        }

        /// <summary>
        /// Sizes are compared in bytes against the parsed criteria.
        /// </summary>
        private static Func<FileInfo, bool>? GetSizeFilter(int operatorId, long criteria)
        {
            Func<FileInfo, bool>? filter;
            switch (operatorId)
            {
                case 1:
                    filter = (f) => f.Length != criteria;
                    break;
                case 2:
                    filter = (f) => f.Length == criteria;
                    break;
                case 3:
                    filter = (f) => f.Length <= criteria;
                    break;
                case 4:
                    filter = (f) => f.Length < criteria;
                    break;
                case 5:
                    filter = (f) => f.Length >= criteria;
                    break;
                case 6:
                    filter = (f) => f.Length > criteria;
                    break;
                default:
                    filter = null;
                    break;
            }
            return filter;
        }

        /// <summary>
        /// Parses the criteria by column type, then removes every file the built predicate matches
        /// from _query. An unparsable date becomes DateTime.MinValue and an unparsable size becomes
        /// 0, so the filter still runs against those values. For example, "Size &gt; abc" keeps
        /// only files larger than 0 bytes.
        /// </summary>
        private void FilterCurrentRecords(int columnId, int operatorId, string criteria)
        {
            object? search = null;

            if (columnId == 1)
                search = DateTime.TryParse(criteria, out DateTime dt) ? dt : DateTime.MinValue;
            else if (columnId == 6)
                search = long.TryParse(criteria, out long nu) ? nu : 0;
            else
                search = criteria;

            var filter = (Func<FileInfo, bool>?)null;

            switch (columnId)
            {
                case 1:
                    filter = GetLastWriteTimeFilter(operatorId, (DateTime)search);
                    break;
                case 2:
                    filter = GetExtensionFilter(operatorId, (string)search);
                    break;
                case 3:
                    filter = GetFileNameFilter(operatorId, (string)search);
                    break;
                case 4:
                    filter = GetNameFilter(operatorId, (string)search);
                    break;
                case 5:
                    filter = GetPathFilter(operatorId, (string)search);
                    break;
                case 6:
                    filter = GetSizeFilter(operatorId, (long)search);
                    break;

            }

            if (filter == null)
                return;

            // The matches are copied into their own list first, because removing items from _query
            // while enumerating it would throw.
            var removeList = _query.Where(filter).ToList();

            foreach (var item in removeList)
                _query.Remove(item);
        }

        /// <summary>
        /// An unknown name returns 0, the id that FilterList rejects.
        /// </summary>
        private int GetColumnID(string columnName)
        {
            return !_columns.ContainsKey(columnName) ? 0 : _columns[columnName];
        }

        private int GetOperatorID(string operatorName)
        {
            return !_operators.ContainsKey(operatorName) ? 0 : _operators[operatorName];
        }

        /// <summary>
        /// Enumerates the files matching fileSpec in path, and in all its subfolders when recurse
        /// is set, appending each one to _query.
        /// </summary>
        private void RecurseFindFile(string path, string fileSpec, bool recurse)
        {
            var rootFolder = new DirectoryInfo(path);

            foreach (var file in rootFolder.EnumerateFiles(fileSpec, recurse ? SearchOption.AllDirectories : SearchOption.TopDirectoryOnly))
            {
                try { _query.Add(file); }
                catch { }
            }
        }

        #region Constructors

        public FileSystemObject() { }

        #endregion

        public void Clear()
        {
            _query.Clear();
        }

        /// <summary>
        /// Clears any previous result first, so a missing folder or a fileSpec containing a
        /// backslash returns 0 with an empty list. sortBy values 1 to 5 sort by full name, name,
        /// extension, length or last write time; any other value keeps enumeration order. Returns
        /// the number of files found.
        /// </summary>
        public int Query(string path, string fileSpec, bool recurse, int sortBy)
        {
            Clear();

            if (!Directory.Exists(path))
                return 0;

            string newfileSpec = string.IsNullOrWhiteSpace(fileSpec) ? Wildcard : fileSpec;

            // The spec must be a bare pattern such as *.txt; folder parts belong in path.
            if (newfileSpec.Contains(Delimiter))
                return 0;

            RecurseFindFile(path, newfileSpec, recurse);

            switch (sortBy)
            {
                case 1:
                    _query.Sort((f1, f2) => string.Compare(f1.FullName, f2.FullName, StringComparison.CurrentCultureIgnoreCase));
                    break;
                case 2:
                    _query.Sort((f1, f2) => string.Compare(f1.Name, f2.Name, StringComparison.CurrentCultureIgnoreCase));
                    break;
                case 3:
                    _query.Sort((f1, f2) => string.Compare(f1.Extension, f2.Extension, StringComparison.CurrentCultureIgnoreCase));
                    break;
                case 4:
                    _query.Sort((f1, f2) => f1.Length.CompareTo(f2.Length));
                    break;
                case 5:
                    _query.Sort((f1, f2) => f1.LastWriteTime.CompareTo(f2.LastWriteTime));
                    break;
            }

            return _query.Count;
        }

        /// <summary>
        /// An empty source is treated as nothing to do and reports success. An empty destination
        /// reports failure without calling the shell. Success means SHFileOperation returned 0 and
        /// no part of the operation was aborted.
        /// </summary>
        public bool Copy(string fileSpecFrom, string fileSpecTo)
        {
            if (string.IsNullOrWhiteSpace(fileSpecFrom))
                return true;

            if (string.IsNullOrWhiteSpace(fileSpecTo))
                return false;

            Native.SHFILEOPSTRUCT shfo;
            shfo = new Native.SHFILEOPSTRUCT();

            // The shell API reads a list of names separated by nulls and ended by an extra null,
            // so two trailing nulls turn one name into a complete list.
            var shFrom = fileSpecFrom + "\0\0";
            var shTo = fileSpecTo + "\0\0";

            shfo.wFunc = Native.FileFuncFlags.FO_COPY;
            shfo.hwnd = WindowHandle;
            shfo.fFlags = GetFlags();

            try
            {
                // The unmanaged copies are made inside the try, so the finally frees them whether
                // the call succeeds or throws. FreeHGlobal does nothing for a zero pointer, which
                // covers a throw before pTo is set.
                shfo.pFrom = Marshal.StringToHGlobalUni(shFrom);
                shfo.pTo = Marshal.StringToHGlobalUni(shTo);

                return Native.NativeMethods.SHFileOperation(ref shfo) == 0 && !shfo.fAnyOperationsAborted;
            }
            finally
            {
                Marshal.FreeHGlobal(shfo.pFrom);
                Marshal.FreeHGlobal(shfo.pTo);
            }
        }

        /// <summary>
        /// Follows the same empty-input and success rules as Copy. Because FOF_ALLOWUNDO is always
        /// set, the shell sends deleted items to the Recycle Bin where one is available.
        /// </summary>
        public bool Delete(string fileSpecFrom)
        {
            if (string.IsNullOrWhiteSpace(fileSpecFrom))
                return true;

            Native.SHFILEOPSTRUCT shfo;
            shfo = new Native.SHFILEOPSTRUCT();

            var shFrom = fileSpecFrom + "\0\0";

            shfo.wFunc = Native.FileFuncFlags.FO_DELETE;
            shfo.hwnd = WindowHandle;
            shfo.fFlags = GetFlags();

            try
            {
                shfo.pFrom = Marshal.StringToHGlobalUni(shFrom);
                return Native.NativeMethods.SHFileOperation(ref shfo) == 0 && !shfo.fAnyOperationsAborted;
            }
            finally
            {
                Marshal.FreeHGlobal(shfo.pFrom);
            }
        }

        /// <summary>
        /// Follows the same empty-input and success rules as Copy, with FO_MOVE as the operation.
        /// </summary>
        public bool Move(string fileSpecFrom, string fileSpecTo)
        {
            if (string.IsNullOrWhiteSpace(fileSpecFrom))
                return true;

            if (string.IsNullOrWhiteSpace(fileSpecTo))
                return false;

            Native.SHFILEOPSTRUCT shfo;
            shfo = new Native.SHFILEOPSTRUCT();

            var shFrom = fileSpecFrom + "\0\0";
            var shTo = fileSpecTo + "\0\0";

            shfo.wFunc = Native.FileFuncFlags.FO_MOVE;
            shfo.hwnd = WindowHandle;
            shfo.fFlags = GetFlags();

            try
            {
                shfo.pFrom = Marshal.StringToHGlobalUni(shFrom);
                shfo.pTo = Marshal.StringToHGlobalUni(shTo);

                return Native.NativeMethods.SHFileOperation(ref shfo) == 0 && !shfo.fAnyOperationsAborted;
            }
            finally
            {
                Marshal.FreeHGlobal(shfo.pFrom);
                Marshal.FreeHGlobal(shfo.pTo);
            }
        }

        /// <summary>
        /// Returns the bytes free to the calling user on the volume holding path, as a double. It
        /// returns -1 for a null or empty path, or when the native call fails. A trailing backslash
        /// is appended when missing, as GetDiskFreeSpaceEx requires for share names.
        /// </summary>
        public static double GetDiskSpaceFree(string path)
        {
            if (string.IsNullOrEmpty(path))
                return -1;

            if (!path.EndsWith("\\"))
                path += "\\";

            if (Native.NativeMethods.GetDiskFreeSpaceEx(path, out var freeBytesAvailable, out var totalNumberOfBytes, out var totalNumberOfFreeBytes))
                return Convert.ToDouble(freeBytesAvailable);
            else
                return -1;
        }

        /// <summary>
        /// Applies one expression to the current list. Empty input, a non-matching expression, an
        /// unknown column or operator, or empty criteria each leave the list untouched.
        /// </summary>
        public void FilterList(string filter)
        {
            if (string.IsNullOrEmpty(filter))
                return;

            var expr = new Regex(FilterRegEx, RegexOptions.IgnoreCase);

            var m = expr.Match(filter);

            if (!m.Success)
                return;

            var columnId = GetColumnID(m.Groups[1].Value);
            var operatorId = GetOperatorID(m.Groups[2].Value);

            if (columnId is > 0 and not 0 && operatorId is > 0 and not 0)
            {
                // The last regex group keeps trailing spaces, so they are trimmed before parsing.
                var criteria = m.Groups[3].Value.Trim();

                if (!string.IsNullOrEmpty(criteria))
                    FilterCurrentRecords(columnId, operatorId, criteria);
            }
        }

        /// <summary>
        /// Wraps the entry at index in a new FileObject. The index must be below Count, or the list
        /// indexer throws.
        /// </summary>
        public FileObject Item(int index)
        {
            return new FileObject(_query[index]);
        }

        #region Properties

        public int Count => _query.Count;
        public bool ShowUI { get; set; }
        /// <summary>
        /// Passed as the owner window of any shell dialogs shown by Copy, Delete and Move.
        /// </summary>
        public IntPtr WindowHandle { get; set; }

        #endregion
    }
}

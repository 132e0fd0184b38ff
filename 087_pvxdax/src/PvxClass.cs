/*
 * Reads a table of class items from a fixed-name file inside a database folder and looks entries
 * up by key, ignoring case. The constructor opens the file read-only with its first index, or
 * leaves it unopened when the file is absent. Find loads every record on first use, and later
 * calls use the cached dictionary. Clear empties the cache and reopens the file so the next Find
 * reloads, and Dispose closes it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using Sage.Pvx.File;
using Sage.Pvx.File.Extensions;
using Sage.Pvx.File.Native;
using Enums = Sage.Pvx.File.Enums;

namespace pvxdax
{
    public class PvxClass : IDisposable
    {
        private readonly Dictionary<string, PvxClassItem> _items = new(StringComparer.OrdinalIgnoreCase);
        private PvxBaseFile? _classFile;
        private PvxIndexInfo? _index;
        private readonly string _fileName;
        private bool _disposed;
        private bool _loaded;

        /// <summary>
        /// Runs once; later calls return early, and _disposed is set even if closing throws.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (_disposed || !disposing)
                return;

            try { CloseFile(); }
            finally { _disposed = true; }
        }

        /// <summary>
        /// Both fields are nulled in the finally, so no handle or index is left behind even when
        /// Dispose throws.
        /// </summary>
        private void CloseFile()
        {
            try { _classFile?.Dispose(); }
            finally
            {
                _classFile = null;
                _index = null;
            }
        }

        private void OpenFile()
        {
            CloseFile();
            _classFile = File.Exists(_fileName) ? new PvxBaseFile(_fileName, Enums.OpenMode.ReadOnly) : null;
            _index = _classFile?.Indexes?.FirstOrDefault();
        }

        /// <summary>
        /// Seeks to the lowest key of the first index when one exists, then reads records in order
        /// until Read returns false. Each record is split on the file's separator and stored under
        /// its first field; a repeated first field makes Dictionary.Add throw. _loaded is set in
        /// the finally, so a missing file or a failed read still counts as loaded, and Find does
        /// not retry until Clear.
        /// </summary>
        private void LoadFile()
        {
            if (_loaded)
                return;

            try
            {
                if (_classFile == null)
                    return;

                if (_index != null)
                    _classFile.Seek(_index.Min(), _index.IndexNumber);

                bool rstatus;

                rstatus = _classFile.Read(out var buffer, Enums.ReadMode.Current);

                while (rstatus)
                {
                    var items = buffer.Split(new char[] { _classFile.Seperator });

                    if (items.Length > 0 && !string.IsNullOrEmpty(items[0]))
                        _items.Add(items[0], new PvxClassItem(items));

                    rstatus = _classFile.Read(out buffer, Enums.ReadMode.Next);
                }
            }
            finally { _loaded = true; }
        }

        #region Constructors

        public PvxClass(string databasePath)
        {
            if (string.IsNullOrEmpty(databasePath)) 
                throw new ArgumentNullException(nameof(databasePath));

            _fileName = Path.Combine(databasePath, "providex.dcl");
            OpenFile();
        }

        #endregion

        public void Clear()
        {
            _items.Clear();
            _loaded = false;
            OpenFile();
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Returns null for an unknown key, which includes every key when the file was absent.
        /// </summary>
        public PvxClassItem? Find(string key)
        {
            if (!_loaded)
                LoadFile();

            return _items.ContainsKey(key) ? _items[key] : null;
        }
    }
}

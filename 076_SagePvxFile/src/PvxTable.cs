/*
 * Presents a native file as a cursor over records that moves both ways, with one reusable
 * PvxDataRow for the current record. Every move goes through ReadRecord, which reads with a
 * ReadMode, updates the Bof and Eof flags and always refills the columns from the
 * separator-delimited record, so any read discards unsaved row edits. Writes go the other way:
 * GetRawRecord joins all column values back into a record, and WriteRecord or DeleteRecord pass
 * it, or the primary key, to the file. Bookmarks map a hash of the primary key to the key itself
 * for later seeks. The table owns the base file and closes it on Dispose.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Security.Cryptography;
using System.Text;
using Sage.Pvx.File.Enums;
using Sage.Pvx.File.Extensions;
using Sage.Pvx.File.Interfaces;
using Sage.Pvx.File.Native;
using System.Diagnostics.CodeAnalysis;

namespace Sage.Pvx.File
{
    public class PvxTable : IPvxTable
    {
        private const string NoValidRecord =
            "This operation requires a valid record and either BOF or EOF is true.";

        private readonly PvxBaseFile _file;
        private readonly PvxDataRow _row;
        /// <summary>
        /// Grows by one entry per distinct primary key bookmarked and is kept for the table's
        /// lifetime.
        /// </summary>
        private readonly Dictionary<string, string> _bookMarks =
            new Dictionary<string, string>();
        private string _record;
        private bool _disposed;
        /// <summary>
        /// A new table sits before the first record; _eof is also set at construction when the file
        /// has no records.
        /// </summary>
        private bool _bof = true;
        private bool _eof;

        /// <summary>
        /// Removes the current record by its primary key value, then moves next so the row shows
        /// the following record, or null values at end of file.
        /// </summary>
        internal void DeleteRecord()
        {
            CheckDisposed();
            GetRawRecord();
            if (!_file.Remove(Keys[0].Value))
            {
                throw new PvxFileException(_file.Error, "DeleteRecord");
            }
            MoveNext();
        }

        internal void WriteRecord()
        {
            CheckDisposed();
            var record = GetRawRecord();
            if (!_file.Write(record))
            {
                throw new PvxFileException(_file.Error, "WriteRecord");
            }
        }

        private void CheckDisposed()
        {
            if (_disposed)
            {
                throw new ObjectDisposedException(GetType().Name);
            }
        }

        /// <summary>
        /// Thrown at either end, since the row then holds no record.
        /// </summary>
        private void CheckValidRecord()
        {
            if (_eof || _bof)
            {
                throw new PvxFileException(NoValidRecord);
            }
        }

        /// <summary>
        /// The bookmark is the Base64 MD5 hash of the primary key value, so two calls on the same
        /// record return the same string and store the key once.
        /// </summary>
        private string GetBookmark()
        {
            CheckValidRecord();
            var key = GetKeyValue(0);
            using (var md5 = MD5.Create())
            {
                var bookmark = Convert.ToBase64String(md5.ComputeHash(Encoding.ASCII.GetBytes(key)));
                if (!_bookMarks.ContainsKey(bookmark))
                {
                    _bookMarks.Add(bookmark, key);
                }
                return bookmark;
            }
        }

        /// <summary>
        /// Only bookmarks issued by this table instance are accepted; the stored key is sought on
        /// key 0 and the record read in place.
        /// </summary>
        private void SetBookmark(string bookmark)
        {
            CheckDisposed();
            if (string.IsNullOrEmpty(bookmark))
            {
                throw new ArgumentNullException("bookmark");
            }
            if (!_bookMarks.ContainsKey(bookmark))
            {
                throw new ApplicationException("Invalid bookmark reference.");
            }
            var key = _bookMarks[bookmark];
            if (!_file.Seek(key, 0))
            {
                throw new PvxFileException(_file.Error, "SetBookmark");
            }
            ReadRecord(ReadMode.Current);
        }

        /// <summary>
        /// A missing or empty record yields no values, so every column is set to null; with
        /// separator '|' and three columns, "A|B" sets A, B and null. The row is snapshotted as
        /// Unmodified even if a SetValue throws.
        /// </summary>
        private void FillColumnData(string record)
        {
            var values = string.IsNullOrEmpty(record)
                ? Array.Empty<string>()
                : record.Split(_file.Seperator);
            try
            {
                for (var i = 0; i < Columns.Count; i++)
                {
                    Columns[i].SetValue(i < values.Length ? values[i] : null);
                }
            }
            finally
            {
                _row.SetCurrent();
            }
        }

        /// <summary>
        /// Seeks key 0 with a null key and marks Bof, ignoring the native result; MoveFirst and
        /// enumeration follow this with a Next read.
        /// </summary>
        private void SetBof()
        {
            CheckDisposed();
            try
            {
                Native.NativeMethods.SeekFile(_file.Handle, null, 0);
            }
            finally
            {
                _bof = true;
            }
        }

        /// <summary>
        /// Seeks key 0 with Keys[0].Size copies of 'ÿ' and marks Eof, ignoring the native result;
        /// MoveLast follows this with a Previous read.
        /// </summary>
        private void SetEof()
        {
            CheckDisposed();
            try
            {
                NativeMethods.SeekFile(_file.Handle, new string('ÿ', Keys[0].Size), 0);
            }
            finally
            {
                _eof = true;
            }
        }

        /// <summary>
        /// Success clears both flags. A failed read whose mode holds all Next bits sets _bof when
        /// it also holds all Previous bits and sets _eof otherwise; a failed Current read leaves
        /// both flags alone. The finally block refills the columns either way, with null values
        /// after a failed read.
        /// </summary>
        private bool ReadRecord(ReadMode direction)
        {
            CheckDisposed();
            try
            {
                if (_file.Read(out _record, direction))
                {
                    _bof = _eof = false;
                    return true;
                }
                if ((direction & ReadMode.Next) == ReadMode.Next)
                {
                    if ((direction & ReadMode.Previous) == ReadMode.Previous)
                    {
                        _bof = true;
                    }
                    else
                    {
                        _eof = true;
                    }
                }
                return false;
            }
            finally
            {
                FillColumnData(_record);
            }
        }

        protected virtual void Dispose(bool disposing)
        {
            if (!disposing || _disposed)
            {
                return;
            }
            try
            {
                _file?.Dispose();
            }
            finally
            {
                _disposed = true;
            }
        }

        public PvxTable(string fileName)
            : this(fileName, OpenMode.ReadWrite)
        {
            ;
        }

        public PvxTable(string fileName, OpenMode mode)
            : this(fileName, null, mode)
        {
            ;
        }

        public PvxTable(string fileName, string password)
            : this(fileName, password, OpenMode.ReadWrite)
        {
            ;
        }

        /// <summary>
        /// The order matters: Keys map index segments onto Columns, and the row sizes its arrays
        /// from Columns.Count, so both must exist before the row is built.
        /// </summary>
        public PvxTable(string fileName, string password,
            OpenMode mode)
        {
            if (string.IsNullOrEmpty(fileName))
            {
                throw new ArgumentNullException("fileName");
            }
            _file = new PvxBaseFile(fileName, password, mode);
            Columns = _file.Columns();
            Keys = new PvxKeys(_file, Columns);
            _eof = _file.RecordCount == 0;
            _row = new PvxDataRow(this);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        [SuppressMessage(
            "Microsoft.Design", 
            "CA1062:Validate arguments of public methods", 
            MessageId = "0")]
        public string GetKeyValue(int key)
        {
            // At Bof or Eof this returns null instead of reading a key.
            CheckDisposed();
            return !_eof && !_bof && _file.GetKey(out var value, key) ? value : null;
        }

        /// <summary>
        /// Rereads the current record with the lock flag, which also refreshes the columns and
        /// drops unsaved edits.
        /// </summary>
        public bool Lock()
        {
            CheckValidRecord();
            return ReadRecord(ReadMode.Current | ReadMode.Lock);
        }

        public bool MoveFirst()
        {
            SetBof();
            return ReadRecord(ReadMode.Next);
        }

        public bool MoveLast()
        {
            SetEof();
            return ReadRecord(ReadMode.Previous);
        }

        public bool MoveNext()
        {
            return ReadRecord(ReadMode.Next);
        }

        public bool MovePrevious()
        {
            return ReadRecord(ReadMode.Previous);
        }

        /// <summary>
        /// Each value, including the last, is followed by the separator: "A", empty and "C" give
        /// "A||C|". Null values become empty.
        /// </summary>
        public string GetRawRecord()
        {
            var sb = new StringBuilder(_file.MaxBufferSize);
            foreach (System.Data.DataColumn column in Columns)
            {
                var value = column.DefaultValue?.ToString() ?? string.Empty;
                sb.Append(value);
                sb.Append(_file.Seperator);
            }
            return sb.ToString();
        }

        /// <summary>
        /// Enumerating moves this table's cursor back to the start and yields the same row object
        /// each time, refilled by each MoveNext; copy values out to keep a record.
        /// </summary>
        public IEnumerator<IPvxDataRow> GetEnumerator()
        {
            SetBof();
            while (MoveNext())
            {
                yield return _row;
            }
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        /// <summary>
        /// After seeking, the record at that position is read, or the next one when that read
        /// fails; the return value reports the seek alone, not whether a record was loaded.
        /// </summary>
        public bool Seek(string value, int keyNumber = -1)
        {
            CheckDisposed();
            var returnValue = _file.Seek(value, keyNumber);
            if (!ReadRecord(ReadMode.Current))
            {
                ReadRecord(ReadMode.Next);
            }
            return returnValue;
        }

        public bool Unlock()
        {
            CheckValidRecord();
            return ReadRecord(ReadMode.Current | ReadMode.Unlock);
        }

        public string Bookmark
        {
            get
            {
                return GetBookmark();
            }
            set
            {
                SetBookmark(value);
            }
        }

        public string TableName => _file.TableName();

        /// <summary>
        /// Read from the file at each access, so it follows the cursor.
        /// </summary>
        public string PrimaryKey => Keys[0].Value;

        public IPvxKeys Keys { get; }

        public IPvxDataRow Row => _row;

        public System.Data.DataColumnCollection Columns { get; }

        public bool Bof
        {
            get
            {
                CheckDisposed();
                return _bof;
            }
        }

        public bool Eof
        {
            get
            {
                CheckDisposed();
                return _eof;
            }
        }
    }
}

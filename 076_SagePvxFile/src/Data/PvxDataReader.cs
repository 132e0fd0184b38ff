/*
 * Exposes a file's records as a forward-only IDataReader with a single result set. The constructor
 * opens the file read-only and builds the column list from its dictionary. Each Read pulls the
 * next record, splits it on the file's separator and stores each field in that column's
 * DefaultValue, converted to the column's type. That slot then serves as the current row for every
 * getter and indexer. Typed getters convert the stored value with System.Convert, and
 * GetSchemaTable describes the same columns. Once Dispose or Close runs, the file and columns are
 * released and most members throw ObjectDisposedException.
 */
using Sage.Pvx.File.Enums;
using Sage.Pvx.File.Extensions;
using Sage.Pvx.File.Interfaces;
using System;
using System.Data;
using System.Linq;

namespace Sage.Pvx.File.Data
{
    public class PvxDataReader : IDataReader
    {
        #region Private Members
        /// <summary>
        /// Columns read from the file's dictionary; their DefaultValue slots hold the fields of the
        /// current record, so this reader overwrites them on every Read.
        /// </summary>
        private DataColumnCollection _columns;
        /// <summary>
        /// Open file wrapper; set to null on disposal, which IsClosed also checks.
        /// </summary>
        private IPvxBaseFile _file;
        private bool _disposed;
        /// <summary>
        /// Raw text of the current record, or null before the first Read and after the end of the
        /// file.
        /// </summary>
        private string _record;

        #endregion Private Members

        #region Private Methods

        /// <summary>
        /// Spreads one delimited record over the columns by position. Fields beyond the column
        /// count are ignored and missing ones become null; with three columns and a record that
        /// splits into A and B, the columns receive A, B and null.
        /// </summary>
        private void FillColumnData(string record)
        {
            // A null record, as after the last Read, yields no fields, so every column is cleared.
            var fields = record == null ? new string[] { } : record.Split(_file.Seperator);
            var count = fields.Length;
            for (int i = 0; i < _columns.Count; i++)
            {
                // SetValue parses the text by the column's type, so a number that fails to parse
                // is stored as 0 rather than throwing.
                _columns[i].SetValue(i < count ? fields[i] : null);
            }
        }

        private void CheckDisposed()
        {
            if (_disposed)
            {
                throw new ObjectDisposedException(typeof(PvxDataReader).Name);
            }
        }
        #endregion Private Methods

        #region Public Methods

        /// <summary>
        /// Releases the file once; later calls, and calls with disposing false, do nothing. The
        /// finally block marks the reader disposed even if the file's own Dispose throws.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!disposing || _disposed)
            {
                return;
            }

            try
            {
                if (_file != null)
                {
                    _file.Dispose();
                }
            }
            finally
            {
                _file = null;
                _columns = null;
                _disposed = true;
            }
        }

        /// <summary>
        /// The file is opened read-only and its columns loaded here in the constructor; a null or
        /// empty file name throws ArgumentNullException before anything is opened.
        /// </summary>
        public PvxDataReader(string fileName, string password = null)
        {
            if (string.IsNullOrEmpty(fileName))
            {
                throw new ArgumentNullException("fileName");
            }

            _file = new PvxBaseFile(fileName, password, Enums.OpenMode.ReadOnly);
            _columns = _file.Columns();
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        public void Close()
        {
            Dispose();
        }

        /// <summary>
        /// Only one result set exists, so this always reports that there is no next one.
        /// </summary>
        public bool NextResult()
        {
            return false;
        }

        /// <summary>
        /// Advances to the next record and returns true while one was read. A false return from the
        /// file read clears the current record, and the finally step refills the columns from
        /// _record, so after the end every column value is null.
        /// </summary>
        public bool Read()
        {
            CheckDisposed();
            try
            {
                if (_file.Read(out _record, ReadMode.Next) == false)
                {
                    _record = null;
                }

                return _record != null;
            }
            finally
            {
                FillColumnData(_record);
            }
        }

        public string GetName(int i)
        {
            CheckDisposed();
            return _columns[i].ColumnName;
        }

        /// <summary>
        /// The typed getters convert the stored column value; a value of the wrong form throws the
        /// usual System.Convert exceptions, such as FormatException for text that is not a boolean.
        /// </summary>
        public bool GetBoolean(int i)
        {
            CheckDisposed();
            return Convert.ToBoolean(this[i]);
        }

        public byte GetByte(int i)
        {
            CheckDisposed();
            return Convert.ToByte(this[i]);
        }

        /// <summary>
        /// Byte, char and nested-reader access are not supported; these members throw after the
        /// disposal check.
        /// </summary>
        public long GetBytes(int i, long fieldOffset, byte[] buffer, int bufferoffset, int length)
        {
            CheckDisposed();
            throw new NotSupportedException("GetBytes not supported.");
        }

        public char GetChar(int i)
        {
            CheckDisposed();
            return Convert.ToChar(this[i]);
        }

        public long GetChars(int i, long fieldoffset, char[] buffer, int bufferoffset, int length)
        {
            CheckDisposed();
            throw new NotSupportedException("GetChars not supported.");
        }

        /// <summary>
        /// Parses the value's string form, so a field that is not in a Guid format throws
        /// FormatException.
        /// </summary>
        public Guid GetGuid(int i)
        {
            CheckDisposed();
            return Guid.Parse(Convert.ToString(this[i]));
        }

        public Int16 GetInt16(int i)
        {
            CheckDisposed();
            return Convert.ToInt16(this[i]);
        }

        public Int32 GetInt32(int i)
        {
            CheckDisposed();
            return Convert.ToInt32(this[i]);
        }

        public Int64 GetInt64(int i)
        {
            CheckDisposed();
            // Converts the value, like the other getters.
            return Convert.ToInt64(this[i]);
        }

        /// <summary>
        /// Converts through double and then narrows, so a value beyond float range becomes
        /// infinity.
        /// </summary>
        public float GetFloat(int i)
        {
            CheckDisposed();
            return (float)Convert.ToDouble(this[i]);
        }

        public double GetDouble(int i)
        {
            CheckDisposed();
            return Convert.ToDouble(this[i]);
        }

        public string GetString(int i)
        {
            CheckDisposed();
            return Convert.ToString(this[i]);
        }

        public decimal GetDecimal(int i)
        {
            CheckDisposed();
            return Convert.ToDecimal(this[i]);
        }

        public DateTime GetDateTime(int i)
        {
            CheckDisposed();
            return Convert.ToDateTime(this[i]);
        }

        public IDataReader GetData(int i)
        {
            CheckDisposed();
            throw new NotSupportedException("GetData not supported.");
        }

        /// <summary>
        /// Null-ness is judged from the stored DefaultValue, which FillColumnData sets to null for
        /// absent fields and after the last record.
        /// </summary>
        public bool IsDBNull(int i)
        {
            CheckDisposed();

            // In-case it wasn't null-terminated properly.
            return (_columns[i].DefaultValue == null || _columns[i].DefaultValue is DBNull);
        }

        /// <summary>
        /// Reports the CLR type's full name, for example System.String, not a native type code.
        /// </summary>
        public string GetDataTypeName(int i)
        {
            CheckDisposed();
            return _columns[i].DataType.ToString();
        }

        public Type GetFieldType(int i)
        {
            CheckDisposed();
            return _columns[i].DataType;
        }

        public object GetValue(int i)
        {
            CheckDisposed();
            return _columns[i].DefaultValue;
        }

        /// <summary>
        /// Copies current values into the caller's array up to the shorter of the two lengths and
        /// returns how many were copied; with four columns and an array of two, it fills two slots
        /// and returns 2.
        /// </summary>
        public int GetValues(object[] values)
        {
            CheckDisposed();

            var count = 0;
            for (var i = 0; (count < values.Length) && (i < _columns.Count); count++, i++)
            {
                values[count] = _columns[i].DefaultValue;
            }
            return count;
        }

        /// <summary>
        /// Looks the name up in the column collection; a null or empty name throws
        /// ArgumentNullException first.
        /// </summary>
        public int GetOrdinal(string name)
        {
            CheckDisposed();

            if (string.IsNullOrEmpty(name))
            {
                throw new ArgumentNullException("name");
            }

            return _columns[name].Ordinal;
        }

        /// <summary>
        /// Builds a fresh schema table with one row per column, in ordinal order, using the
        /// standard IDataReader schema column names. Every column is reported as nullable,
        /// read-only and not unique. Only columns that appear as segments of the first index, key
        /// number 0, are marked as keys.
        /// </summary>
        public DataTable GetSchemaTable()
        {
            CheckDisposed();

            var table = new DataTable();
            var tableName = PvxBaseFileExtensions.TableName(_file);
            var keys = PvxBaseFileExtensions.KeyColumns(_file, 0); // <-- Column up for primary key (natural index). KeyNumber is Zero-based.

            table.Columns.Add(new DataColumn("ColumnName", typeof(string)));            // 0
            table.Columns.Add(new DataColumn("ColumnOrdinal", typeof(int)));            // 1
            table.Columns.Add(new DataColumn("ColumnSize", typeof(int)));               // 2
            table.Columns.Add(new DataColumn("NumericPrecision", typeof(int)));         // 3
            table.Columns.Add(new DataColumn("NumericScale", typeof(int)));             // 4
            table.Columns.Add(new DataColumn("DataType", typeof(Type)));                // 5
            table.Columns.Add(new DataColumn("ProviderType", typeof(Type)));            // 6
            table.Columns.Add(new DataColumn("IsLong", typeof(bool)));                  // 7
            table.Columns.Add(new DataColumn("AllowDBNull", typeof(bool)));             // 8
            table.Columns.Add(new DataColumn("IsReadOnly", typeof(bool)));              // 9
            table.Columns.Add(new DataColumn("IsRowVersion", typeof(bool)));            // 10
            table.Columns.Add(new DataColumn("IsUnique", typeof(bool)));                // 11
            table.Columns.Add(new DataColumn("IsKey", typeof(bool)));                   // 12
            table.Columns.Add(new DataColumn("IsAutoIncrement", typeof(bool)));         // 13
            table.Columns.Add(new DataColumn("BaseSchemaName", typeof(string)));        // 14
            table.Columns.Add(new DataColumn("BaseCatalogName", typeof(string)));       // 15
            table.Columns.Add(new DataColumn("BaseTableName", typeof(string)));         // 16
            table.Columns.Add(new DataColumn("BaseColumnName", typeof(string)));        // 17

            foreach (DataColumn column in _columns)
            {
                var row = table.NewRow();
                row[0] = column.ColumnName;
                row[1] = column.Ordinal;
                // Numeric columns get no MaxLength from the dictionary, so they report the
                // DataColumn default of -1 here.
                row[2] = column.MaxLength;
                // Precision and Scale read the column's extended properties and give 0 where none
                // were stored, as for string columns.
                row[3] = column.Precision();
                row[4] = column.Scale();
                row[5] = column.DataType;
                row[6] = column.DataType;
                row[7] = false;
                row[8] = true;
                row[9] = true;
                row[10] = false;
                row[11] = false;
                // A column is a key when its zero-based ordinal equals a segment's field number; a
                // first index on the fields at ordinals 0 and 2 marks only those two rows.
                row[12] = keys == null ? false : (keys.Any(i => column.Ordinal == i));
                row[13] = false;
                row[14] = null;
                row[15] = null;
                row[16] = tableName;
                row[17] = column.ColumnName;

                table.Rows.Add(row);
            }

            return table;
        }

        #endregion Public Methods

        #region Public Properties

        /// <summary>
        /// Both indexers return the stored value as SetValue left it (string, int, double or null),
        /// without further conversion.
        /// </summary>
        public object this[int i]
        {
            get
            {
                CheckDisposed();
                return _columns[i].DefaultValue;
            }
        }

        public object this[string name]
        {
            get
            {
                CheckDisposed();
                return _columns[name].DefaultValue;
            }
        }

        public int Depth
        {
            get { return 0; }
        }

        public bool IsClosed
        {
            // True after Dispose or Close, since both clear the file and set the disposed flag.
            get { return (_file == null) || _disposed; }
        }

        /// <summary>
        /// -1 signals that no records are inserted, changed or deleted through this reader.
        /// </summary>
        public int RecordsAffected
        {
            get { return -1; }
        }

        /// <summary>
        /// Counts every dictionary column, whether or not the current record filled it.
        /// </summary>
        public int FieldCount
        {
            get
            {
                CheckDisposed();
                return _columns.Count;
            }
        }

        #endregion Public Properties
    }
}

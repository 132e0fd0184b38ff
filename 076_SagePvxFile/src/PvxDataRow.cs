/*
 * Holds the single reusable row through which a PvxTable exposes its current record. Field values
 * live in the table's columns and are read back through each column's DefaultValue; the row keeps
 * only a snapshot of values as loaded (_original), a changed flag per column and a RowState. The
 * table calls SetCurrent after every fill, which snapshots the values and marks the row
 * Unmodified; setters mark it Modified, AcceptChanges writes the record through the table, and
 * CancelEdit restores changed columns from the snapshot. A new row starts Invalid, so nothing can
 * be edited until the table has filled it.
 */
using System;
using System.Data;
using System.Diagnostics.CodeAnalysis;
using Sage.Pvx.File.Enums;
using Sage.Pvx.File.Extensions;
using Sage.Pvx.File.Interfaces;

namespace Sage.Pvx.File
{
    public class PvxDataRow : IPvxDataRow
    {
        private PvxTable _table;
        private readonly object[] _original;
        private bool[] _changed;

        private void CheckValidRowState()
        {
            if (RowState == RowState.Invalid)
            {
                throw new ApplicationException("Current row is invalid.");
            }
            if (RowState == RowState.Deleted)
            {
                throw new ApplicationException("Current row has been deleted.");
            }
        }

        /// <summary>
        /// Assigns values by position from column 0; a null or empty array changes nothing, and
        /// more values than columns throws before anything is set. RowState becomes Modified even
        /// if a SetValue throws partway.
        /// </summary>
        private void SetValues(object[] values)
        {
            CheckValidRowState();
            if (values == null | values?.Length == 0)
            {
                return;
            }
            if (values?.Length > _table.Columns.Count)
            {
                throw new IndexOutOfRangeException();
            }
            try
            {
                for (var index = 0; index < values?.Length; index++)
                {
                    _table.Columns[index].SetValue(values[index]);
                    _changed[index] = true;
                }
            }
            finally
            {
                RowState = RowState.Modified;
            }
        }

        private void SetColumnValue(DataColumn column, object value)
        {
            CheckValidRowState();
            _table.Columns[column.ColumnName].SetValue(value);
            _changed[column.Ordinal] = true;
            RowState = RowState.Modified;
        }

        /// <summary>
        /// Called by the table after loading a record: the loaded column values become the baseline
        /// that CancelEdit returns to, and all change flags are cleared.
        /// </summary>
        internal void SetCurrent()
        {
            try
            {
                for (var i = 0; i < _changed.Length; i++)
                {
                    _original[i] = _table.Columns[i].DefaultValue;
                    _changed[i] = false;
                }
            }
            finally
            {
                RowState = RowState.Unmodified;
            }
        }

        /// <summary>
        /// Clears every column value, snapshot entry and flag, leaving a row that
        /// CheckValidRowState rejects.
        /// </summary>
        internal void SetInvalid()
        {
            try
            {
                for (var i = 0; i < _changed.Length; i++)
                {
                    _table.Columns[i].SetValue((string) null);
                    _original[i] = null;
                    _changed[i] = false;
                }
            }
            finally
            {
                RowState = RowState.Invalid;
            }
        }

        /// <summary>
        /// Both arrays are sized from the table's column count at this point, so the table's
        /// columns must be complete before the row is created.
        /// </summary>
        public PvxDataRow(PvxTable table)
        {
            _table = table ?? throw new ArgumentNullException("table");
            _original = new object[_table.Columns.Count];
            _changed = new bool[_table.Columns.Count];
            RowState = RowState.Invalid;
        }

        /// <summary>
        /// Writes the whole record rebuilt from all columns, not only the changed ones, then copies
        /// changed values into the snapshot. An Unmodified row is not written. RowState is set
        /// Unmodified in finally, including when WriteRecord throws.
        /// </summary>
        public void AcceptChanges()
        {
            CheckValidRowState();
            if (RowState != RowState.Modified)
            {
                return;
            }
            try
            {
                _table.WriteRecord();
                for (var i = 0; i < _changed.Length; i++)
                {
                    if (_changed[i])
                    {
                        _original[i] = _table.Columns[i].DefaultValue;
                    }
                    _changed[i] = false;
                }
            }
            finally
            {
                RowState = RowState.Unmodified;
            }
        }

        /// <summary>
        /// Only columns flagged as changed are put back from the snapshot, so a row marked by
        /// SetModified alone has nothing to restore.
        /// </summary>
        public void CancelEdit()
        {
            CheckValidRowState();
            if (RowState != RowState.Modified)
            {
                return;
            }
            try
            {
                for (var i = 0; i < _changed.Length; i++)
                {
                    if (_changed[i])
                    {
                        _table.Columns[i].SetValue(_original[i]);
                    }
                    _changed[i] = false;
                }
            }
            finally
            {
                RowState = RowState.Unmodified;
            }
        }

        /// <summary>
        /// Unsaved edits are dropped first; the table then removes the record by its primary key
        /// and moves to the next record, which refills this same row.
        /// </summary>
        public void Delete()
        {
            CancelEdit();
            _table.DeleteRecord();
        }

        public bool IsNull(DataColumn column)
        {
            return this[column] == null || this[column] is DBNull;
        }

        [SuppressMessage(
            "Microsoft.Design", 
            "CA1062:Validate arguments of public methods", 
            MessageId = "0")]
        public string KeyValue(int index)
        {
            // With two keys the valid range is 0 to 1; the range is checked before the row state.
            if (index < 0 || index > _table.Keys.Count - 1)
            {
                throw new IndexOutOfRangeException();
            }
            CheckValidRowState();
            return _table.GetKeyValue(index);
        }

        public bool IsNull(int columnIndex)
        {
            return this[columnIndex] == null || this[columnIndex] is DBNull;
        }

        public bool IsNull(string columnName)
        {
            return this[columnName] == null || this[columnName] is DBNull;
        }

        /// <summary>
        /// Marks the row for writing without flagging any column, so AcceptChanges writes the
        /// current record as it stands and leaves the snapshot untouched.
        /// </summary>
        public void SetModified()
        {
            CheckValidRowState();
            RowState = RowState.Modified;
        }

        /// <summary>
        /// Getters read the column's DefaultValue straight from the table with no row state check;
        /// setters go through SetColumnValue, which checks state and flags the column by its
        /// ordinal.
        /// </summary>
        public object this[DataColumn column]
        {
            get
            {
                return _table.Columns[column.ColumnName].DefaultValue;
            }
            set
            {
                SetColumnValue(column, value);
            }
        }

        public object this[string columnName]
        {
            get
            {
                return _table.Columns[columnName].DefaultValue;
            }
            set
            {
                SetColumnValue(_table.Columns[columnName], value);
            }
        }

        public object this[int columnIndex]
        {
            get
            {
                return _table.Columns[columnIndex].DefaultValue;
            }
            set
            {
                SetColumnValue(_table.Columns[columnIndex], value);
            }
        }

        public IPvxTable Table => _table;

        /// <summary>
        /// Rebuilds the separator-delimited record from the current column values.
        /// </summary>
        public string RawRecord
        {
            get
            {
                CheckValidRowState();
                return _table.GetRawRecord();
            }
        }

        public RowState RowState { get; private set; }
    }
}

/*
 * Tabular query result holding column names, set through SetColumns, and a list of rows, each
 * wrapping one value array.
 */
using System.Collections.Generic;

namespace ValmeVex.Data.MemoryDB
{
    internal class ResultSet : IResultSet, IResultSetInternals
    {
        private string[] _columnnames;
        private List<IResultSetRow> _rows = new List<IResultSetRow>();

        #region IResultSet Members

        public string[] ColumnNames
        {
            get
            {
                return _columnnames;
            }
        }

        public List<IResultSetRow> Rows
        {
            get 
            {
                return _rows;
            }
        }

        /// <summary>
        /// The values array is stored as given, with no check against the column count. Rows
        /// returns the live list.
        /// </summary>
        public void AddRow(object[] values)
        {
            IResultSetRowInternals row = new ResultSetRow();
            row.SetValues(values);
            _rows.Add((IResultSetRow)row);
        }
        #endregion

        #region IResultSetInternals Members

        public void SetColumns(string[] columnNames)
        {
            _columnnames = columnNames;
        }

        #endregion
    }
}

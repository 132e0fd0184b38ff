/*
 * Collects equality and IN filters through a fluent chain and hands them, with the chosen columns,
 * to the table's FilterAndGetColumnsValueList in one call.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace ValmeVex.Data.MemoryDB
{
    [Obsolete]
    internal class TableSelectQuery : ITableSelectQuery
    {
        private ITable _table = null;
        private string[] _columnstoselect = null; 

        /// <summary>
        /// The filter lists run in parallel: the column at index i goes with the value array at
        /// index i.
        /// </summary>
        private List<string> _filtercolumns = null;
        private List<object[]> _filtervalues = null;

        internal TableSelectQuery(ITable table, string[] columnsToSelect)
        {
            _table = table;
            _columnstoselect = columnsToSelect;

            _filtercolumns = new List<string>();
            _filtervalues = new List<object[]>();
        }

        /// <summary>
        /// WHERE and AND return the same object and record nothing; they exist only so the chain
        /// reads like a query.
        /// </summary>
        public ITableSelectQuery WHERE() { return this; }
        public ITableSelectQuery AND() { return this; }

        /// <summary>
        /// One value is wrapped in a one-element array, so equality is stored the same way as IN.
        /// </summary>
        public ITableSelectQuery IsEqual(string column, object value) 
        {
            _filtercolumns.Add(column);
            _filtervalues.Add(new object[]{value});
            return this;
        }

        public ITableSelectQuery IsIn(string column, object[] values)
        {
            _filtercolumns.Add(column);
            _filtervalues.Add(values);
            return this;
        }

        /// <summary>
        /// When the table is Table, no filters select every row, and the result holds one list per
        /// selected column, in the order given.
        /// </summary>
        public List<List<Object>> Execute()
        {
            return _table.FilterAndGetColumnsValueList(
                _filtercolumns.ToArray(),
                _filtervalues.ToArray(),
                _columnstoselect
            );
        }
    }
}

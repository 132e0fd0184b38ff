/*
 * Builds a filtered sum through a fluent chain, storing filter columns and their accepted string
 * values, and passes them all to the table's SUM on Execute.
 */
using System;
using System.Collections.Generic;

namespace ValmeVex.Data.MemoryDB
{
    internal class TableSumQuery : ITableSumQuery
    {
        private ITable _table = null;
        private string _columntosum = null;

        private List<string> _filtercolumns = null;
        /// <summary>
        /// These are string arrays, but a string[][] converts to the object[][] parameter of SUM by
        /// array covariance.
        /// </summary>
        private List<string[]> _filtervalues = null;

        internal TableSumQuery(ITable table, string columnToSum)
        {
            _table = table;
            _columntosum = columnToSum;
            
            _filtercolumns = new List<string>();
            _filtervalues = new List<string[]>();
        }

        /// <summary>
        /// WHERE and AND add no state and only return this.
        /// </summary>
        public ITableSumQuery WHERE() { return this; }
        public ITableSumQuery AND() { return this; }

        /// <summary>
        /// Equality is stored as a one-value IN, so both filters reach SUM in the same form.
        /// </summary>
        public ITableSumQuery IsEqual(string column, string value)
        {
            _filtercolumns.Add(column);
            _filtervalues.Add(new string[] { value });
            return this;
        }

        public ITableSumQuery IsIn(string column, string[] values)
        {
            _filtercolumns.Add(column);
            _filtervalues.Add(values);
            return this;
        }

        public Double Execute()
        {
            return _table.SUM(
                _columntosum,
                _filtercolumns.ToArray(),
                _filtervalues.ToArray()
            );
        }
    }
}

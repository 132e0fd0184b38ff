/*
 * Declares the table contracts: a small public ITable for name, columns, filtered sum and filtered
 * selection, and an internal ITableInternals with the full set of loading, indexing and query
 * methods that Table implements. It also declares the older ITableSelectQuery chain.
 */
using System;
using System.Collections.Generic;

namespace ValmeVex.Data.MemoryDB
{
    /// <summary>
    /// Public callers get only read and query methods; loading rows and managing indexes stay on
    /// the internal interface.
    /// </summary>
    public interface ITable
    {
        String Name { get; }
        String[] ColumnNames { get; }

        double SUM(string columnName, String[] filterColumns, Object[][] filterColumnValues);

        List<List<Object>> FilterAndGetColumnsValueList(String[] filterColumnNames, Object[][] filterColumnValues, String[] columnNamesToReturnValues);
    }

    internal interface ITableInternals
    {
        String Name { get; }
        String[] ColumnNames { get; }
        Type[] ColumnTypes { get; }

        void SetColumns(String[] columnNames, Type[] types);
        /// <summary>
        /// In Table, values are positional in SetColumns order, and each cached index also takes
        /// the new row.
        /// </summary>
        void AddRow(Object[] columnValues);

        object GetColumnValueAt(string columnName, int rowNumber);
        long RowCount { get; }

        /// <summary>
        /// Index keys are the column names joined with "^" and upper-cased, so "Region","Year"
        /// gives "REGION^YEAR".
        /// </summary>
        void DropIndex(string indexKey);
        IndexTree GetIndexByKey(string indexKey);

        /// <summary>
        /// GetIndex builds and caches the index when it is missing; GetIndexIfExists returns null
        /// instead of building it.
        /// </summary>
        IndexTree GetIndex(String[] columnNames);
        IndexTree GetIndexIfExists(String[] columnNames);
        /// <summary>
        /// In Table, this returns the positions of the given names sorted by how many distinct
        /// values each column holds, fewest first, computed once and then reused. For example, if
        /// Year has 3 distinct values and Region has 10, then {"Region","Year"} gives {1,0}, and
        /// names that match no column exactly are dropped.
        /// </summary>
        int[] GetColumnArrayIndexesOrderedByColumnCardinality(string[] columnNames);

        double SUM(string columnName, String[] filterColumns, Object[][] filterColumnValues);
        /// <summary>
        /// In Table, the extra row numbers are intersected with the filter result through bit maps,
        /// and matching rows come back in ascending row order.
        /// </summary>
        double SUM(string columnName, String[] filterColumns, Object[][] filterColumnValues, int[] additionalRowNumbersToFilter);
        
        ITableSumQuery SUM(String measureName);

        List<List<Object>> GetColumnsValueList(String[] columnNamesToReturnValues);

        List<List<Object>> FilterAndGetColumnsValueList(String[] filterColumnNames, Object[][] filterColumnValues, String[] columnNamesToReturnValues);
        List<List<Object>> FilterAndGetColumnsValueList(String[] filterColumnNames, Object[][] filterColumnValues, String[] columnNamesToReturnValues, int[] additionalRowNumbersToFilter);

        List<int> FilterAndGetRowNumbersList(String[] filterColumnNames, Object[][] filterColumnValues);
        /// <summary>
        /// With null or empty filter arrays, every row number from 0 to RowCount minus 1 is
        /// returned.
        /// </summary>
        List<int> FilterAndGetRowNumbersList(String[] filterColumnNames, Object[][] filterColumnValues, int[] additionalRowNumbersToFilter);
    }

    [Obsolete]
    internal interface ITableSelectQuery
    {
        ITableSelectQuery WHERE();
        ITableSelectQuery AND();
        ITableSelectQuery IsEqual(string column, object value);
        ITableSelectQuery IsIn(string column, object[] values);

        List<List<Object>> Execute();
    }
}

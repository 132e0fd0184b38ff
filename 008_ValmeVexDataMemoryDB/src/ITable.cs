using System;
using System.Collections.Generic;

namespace ValmeVex.Data.MemoryDB
{
    public interface ITable
    {
        string Name { get; }
        long RowCount { get; }
        string[] ColumnNames { get; }
        Type[] ColumnTypes { get; }

        /// <summary>
        /// The order of dimensionNames fixes the order AddRow expects its values in, and types must
        /// line up with dimensionNames position by position.
        /// </summary>
        void SetColumns(string[] dimensionNames, Type[] types);
        /// <summary>
        /// Values should be in the same order as columns added during table creation
        /// </summary>
        void AddRow(object[] values);
        /// <summary>
        /// SQL analog: SELECT SUM([columnName]) WHERE [filterColumns] IN [filterColumnValues];
        /// Pay attention that filterColumnValues is not an array of values to filter,
        /// it's a matrix with such design:
        /// 
        /// *ij* - is a filterColumns[i] row number in the input GetColumnValueListMatrix(filterColumns)
        /// 
        /// filterColumnValues[0][0],  filterColumnValues[0][1],  filterColumnValues[0][2]    <-- one row of filter value set [0]
        /// filterColumnValues[1][0],  filterColumnValues[1][1],  filterColumnValues[1][2]    <-- one row of filter value set [1]
        ///        ^                      ^                      ^                      
        ///  filterColumns[0]       filterColumns[1]       filterColumns[2]
        ///  
        ///  
        /// filterColumnValues = new object[][]{
        ///                             new object[] {
        ///                                 filterColumns0Value,
        ///                                 filterColumns1Value,
        ///                                 filterColumns2Vlaue
        ///                             },
        ///                             new object[] {
        ///                                 filterColumns0Value2,
        ///                                 filterColumns1Value2,
        ///                                 filterColumns2Vlaue2
        ///                             }
        ///                         };
        ///                          
        /// GetColumnValueListMatrix(filterColumns) is:
        ///                          
        /// filterColumns[0] -> new List< object >() {
        ///                         column1FilterValue,
        ///                         column1FilterValue2
        ///                     },
        /// filterColumns[1] -> new List< object >() {
        ///                         column2FilterValue,
        ///                         column2FilterValue2
        ///                     },
        /// filterColumns[2] -> new List< object >() {
        ///                         column3FilterValue,
        ///                         column3FilterValue2
        ///                     },
        /// 
        /// </summary>
        double SUM(string columnName, string[] filterColumns, object[][] filterColumnValues);
        /// <summary>
        /// Same as the three-argument SUM, but only rows whose numbers are in
        /// additionalRowNumbersToFilter are considered. The row numbers match those returned by
        /// FilterAndGetRowNumbersList, so its result can narrow a later sum.
        /// </summary>
        double SUM(string columnName, string[] filterColumns, object[][] filterColumnValues, int[] additionalRowNumbersToFilter);
        /// <summary>
        /// Starts a fluent sum query that is run with Execute.
        /// </summary>
        ITableSumQuery SUM(string columnName);

        /// <summary>
        /// Uses the same filter matrix as SUM: each inner array is one set of values, in the order
        /// of filterColumns. The result holds values of columnNamesToReturnValues for the matching
        /// rows.
        /// </summary>
        List<List<object>> FilterAndGetColumnsValueList(string[] filterColumns, object[][] filterColumnValues, string[] columnNamesToReturnValues);
        List<List<object>> FilterAndGetColumnsValueList(string[] filterColumns, object[][] filterColumnValues, string[] columnNamesToReturnValues, int[] additionalRowNumbersToFilter);
        /// <summary>
        /// Returns the row numbers of rows matching any of the filter value sets, in the same
        /// matrix layout as SUM.
        /// </summary>
        List<int> FilterAndGetRowNumbersList(string[] filterColumnNames, object[][] filterColumnValues);
        List<int> FilterAndGetRowNumbersList(string[] filterColumnNames, object[][] filterColumnValues, int[] additionalRowNumbersToFilter);    
    }

    internal interface ITableInternals
    {
        /// <summary>
        /// GetIndex builds an index when none exists yet, while GetIndexIfExists only looks one up.
        /// </summary>
        IndexTree GetIndex(string[] columnNames);
        IndexTree GetIndexByKey(string indexKey);
        IndexTree GetIndexIfExists(string[] columnNames);
        void DropIndex(string indexKey);
        object GetColumnValueAt(string columnName, int rowNumber);
        /// <summary>
        /// Returns positions into columnNames ordered by each column's cardinality, so callers can
        /// choose the order in which columns are filtered.
        /// </summary>
        int[] GetColumnArrayIndexesOrderedByColumnCardinality(string[] columnNames);
    }

    [Obsolete]
    public interface ITableSelectQuery
    {
        ITableSelectQuery WHERE();
        ITableSelectQuery AND();
        ITableSelectQuery IsEqual(string column, object value);
        ITableSelectQuery IsIn(string column, object[] value);
        List<List<object>> Execute();
    }

    public interface ITableSumQuery
    {
        ITableSumQuery WHERE();
        ITableSumQuery AND();
        /// <summary>
        /// Values are strings here, unlike the object values the obsolete ITableSelectQuery takes.
        /// </summary>
        ITableSumQuery IsEqual(string column, string value);
        ITableSumQuery IsIn(string column, string[] value);
        double Execute();
    }
}

/*
 * Declares an older measure table with named dimension and measure columns, rows of string
 * dimensions and double measures, Excel loading, and sums that are filtered by dimension values.
 */
using System;

namespace ValmeVex.Data.MemoryDB
{
    [Obsolete]
    public interface IMeasureTable
    {
        string Name { get; }
        long RowCount { get; }

        void SetDimensions(string[] dimensionNames);
        void SetMeasures(string[] measureNames);

        void AddRow(string[] dimensionValues, double[] measureValues);

        void LoadFromExcel(object workbook, string sheetName);

        /// <summary>
        /// Each entry of dimensions pairs by position with the array of accepted values at the same
        /// index in dimensionValues.
        /// </summary>
        double SUM(string measureName, string[] dimensions, string[][] dimensionValues);
        IMeasureTableSumQuery SUM(string measureName);
    }

    /// <summary>
    /// Fluent sum query, where WHERE and AND take no arguments and only IsEqual and IsIn carry
    /// filter data.
    /// </summary>
    public interface IMeasureTableSumQuery
    {
        IMeasureTableSumQuery WHERE();
        IMeasureTableSumQuery AND();
        IMeasureTableSumQuery IsEqual(string column, string value);
        IMeasureTableSumQuery IsIn(string column, string[] value);

        Double Execute();
    }
}

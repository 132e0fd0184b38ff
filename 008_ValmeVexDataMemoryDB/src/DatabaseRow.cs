/*
 * Declares the shapes of query results: a result set holds column names and a list of rows, and
 * each row holds an object array of values, with internal interfaces for filling them in.
 */
using System.Collections.Generic;

namespace ValmeVex.Data.MemoryDB
{
    public interface IResultSet
    {
        string[] ColumnNames { get; }
        List<IResultSetRow> Rows { get; }

        void AddRow(object[] values);
    }

    internal interface IResultSetInternals
    {
        void AddRow(object[] values);
        void SetColumns(string[] columnNames);
    }

    public interface IResultSetRow
    {
        object[] Values { get; }
    }

    internal interface IResultSetRowInternals
    {
        void SetValues(object[] values);
    }
}

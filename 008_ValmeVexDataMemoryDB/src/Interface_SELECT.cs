/*
 * Defines the fluent SELECT grammar as a chain of step interfaces, where each method returns the
 * interface that lists the moves allowed next. A query starts at ISELECT, adds output items
 * through COLUMN, SUM, VALUE or STRINGTEMPLATE steps, and leaves the column list with FROM. Which
 * methods each step offers decides what can follow it, so invalid orders fail to compile rather
 * than at run time. The public steps feed ISELECTInternals, which records table names, columns,
 * aliases, joins, filters and grouping for Execute.
 */
namespace ValmeVex.Data.MemoryDB
{
    /* SELECT */

    public interface ISELECT
    {
        /// <summary>
        /// TOP and DISTINCT return ISELECT itself, so both are set before the first column and can
        /// be chained in either order.
        /// </summary>
        ISELECT TOP(int N);
        ISELECT DISTINCT { get; }

        /// <summary>
        /// The two COLUMN overloads lead to different step types, one for a bare column name and
        /// one for a column qualified by a table name.
        /// </summary>
        ISELECTCOLUMN COLUMN(string columnName);
        ISELECTTABLECOLUMN COLUMN(string tableName, string columnName);

        /// <summary>
        /// COLUMNS takes the whole list in one call, and its step offers only FROM, so columns
        /// given this way cannot be aliased, summed or followed by more items.
        /// </summary>
        ISELECTCOLUMNS COLUMNS(params string[] columnNames);

        ISELECTSUMCOLUMN SUM(string columnName);
        ISELECTSUMCOLUMN SUM(string tableName, string columnName);
    }

    /* SELECT COLUMN */

    public interface ISELECTCOLUMN
    {
        /// <summary>
        /// AS is offered only straight after an item; the alias step has no AS of its own, so one
        /// item cannot be aliased twice in a row.
        /// </summary>
        ISELECTCOLUMNALIAS AS(string aliasName);

        ISELECTCOLUMN COLUMN(string columnName);
        ISELECTTABLECOLUMN COLUMN(string tableName, string columnName);

        ISELECTSUMCOLUMN SUM(string columnName);
        ISELECTSUMCOLUMN SUM(string tableName, string columnName);

        /// <summary>
        /// VALUE takes any object and STRINGTEMPLATE takes a template string; both continue the
        /// same chain as a column does.
        /// </summary>
        ISELECTLITERALVALUE VALUE(object value);

        ISELECTSTRINGTEMPLATE STRINGTEMPLATE(string template);

        /// <summary>
        /// FROM ends the list of output items and names the first table; the chain then continues
        /// through IFROM.
        /// </summary>
        IFROM FROM(string tableName);
    }

    /* SELECT COLUMN ALIAS */

    public interface ISELECTCOLUMNALIAS
    {
        ISELECTCOLUMN COLUMN(string columnName);
        ISELECTTABLECOLUMN COLUMN(string tableName, string columnName);

        ISELECTSUMCOLUMN SUM(string columnName);
        ISELECTSUMCOLUMN SUM(string tableName, string columnName);

        ISELECTLITERALVALUE VALUE(object value);

        ISELECTSTRINGTEMPLATE STRINGTEMPLATE(string template);

        IFROM FROM(string tableName);
    }

    /* SELECT TABLE COLUMN */

    public interface ISELECTTABLECOLUMN
    {
        ISELECTCOLUMNALIAS AS(string aliasName);

        ISELECTCOLUMN COLUMN(string columnName);
        ISELECTTABLECOLUMN COLUMN(string tableName, string columnName);

        ISELECTSUMCOLUMN SUM(string columnName);
        ISELECTSUMCOLUMN SUM(string tableName, string columnName);

        ISELECTLITERALVALUE VALUE(object value);

        ISELECTSTRINGTEMPLATE STRINGTEMPLATE(string template);

        IFROM FROM(string tableName);
    }

    /* SELECT SUM COLUMN */

    public interface ISELECTSUMCOLUMN
    {
        ISELECTCOLUMNALIAS AS(string aliasName);

        ISELECTCOLUMN COLUMN(string columnName);
        ISELECTTABLECOLUMN COLUMN(string tableName, string columnName);

        ISELECTSUMCOLUMN SUM(string columnName);
        ISELECTSUMCOLUMN SUM(string tableName, string columnName);

        ISELECTLITERALVALUE VALUE(object value);

        ISELECTSTRINGTEMPLATE STRINGTEMPLATE(string template);

        IFROM FROM(string tableName);
    }

    /* SELECT COLUMNS */

    public interface ISELECTCOLUMNS
    {
        IFROM FROM(string tableName);
    }

    /* SELECT LITERAL VALUE */

    public interface ISELECTLITERALVALUE
    {
        ISELECTCOLUMNALIAS AS(string aliasName);

        ISELECTCOLUMN COLUMN(string columnName);
        ISELECTTABLECOLUMN COLUMN(string tableName, string columnName);

        ISELECTSUMCOLUMN SUM(string columnName);
        ISELECTSUMCOLUMN SUM(string tableName, string columnName);

        ISELECTLITERALVALUE VALUE(object value);

        ISELECTSTRINGTEMPLATE STRINGTEMPLATE(string template);

        IFROM FROM(string tableName);
    }

    /* SELECT STRING TEMPLATE */

    public interface ISELECTSTRINGTEMPLATE
    {
        ISELECTCOLUMNALIAS AS(string aliasName);

        ISELECTCOLUMN COLUMN(string columnName);
        ISELECTTABLECOLUMN COLUMN(string tableName, string columnName);

        ISELECTSUMCOLUMN SUM(string columnName);
        ISELECTSUMCOLUMN SUM(string tableName, string columnName);

        ISELECTLITERALVALUE VALUE(object value);

        ISELECTSTRINGTEMPLATE STRINGTEMPLATE(string template);

        IFROM FROM(string tableName);
    }

    /* SELECT (internal interface) */

    internal interface ISELECTInternals
    {
        /// <summary>
        /// The public step objects fill this internal side as the chain is walked, and Execute
        /// produces the result set from what was recorded.
        /// </summary>
        void SetFROMTableName(string tableName);

        void AddINNERJOINTableName(string tableName);
        void AddLEFTJOINTableName(string tableName);

        /// <summary>
        /// Table names for output columns, join sides, filters and GROUP BY are passed by their own
        /// methods, separate from the column names.
        /// </summary>
        void AddColumnTableName(string tableName);

        /// <summary>
        /// One method records both plain and aggregated columns, told apart by the aggregate type.
        /// </summary>
        void AddColumn(string columnName, SELECT.AggregateTypes aggregateType);

        void AddColumnAlias(string aliasName);

        void AddSelectLiteralValue(object value);
        void AddSelectStringTemplate (string template);

        /// <summary>
        /// Join conditions are recorded as left and right table-column pairs, matching the COLUMN,
        /// EQUALSTO, COLUMN steps of the join chain.
        /// </summary>
        void AddJOINColumnLHS(string tableName, string columnName);
        void AddJOINColumnRHS(string tableName, string columnName);

        /// <summary>
        /// WHERE.ONLYIF passes its bool argument here before returning the step whose condition
        /// follows.
        /// </summary>
        void SetTakeANDFlag(bool flag);

        void AddFilterColumn(string tableName, string columnName);
        void AddFilterColumn(string columnName);
        /// <summary>
        /// Filter values arrive as an array per filter column.
        /// </summary>
        void AddFilterColumnValues(object[] columnValues);

        void AddGROUPBYColumnTableName(string tableName);
        void AddGROUPBYColumn(string columnName);

        /// <summary>
        /// TABLEROWNUMBERS records only the table here; the row numbers for it come through the
        /// separate call below.
        /// </summary>
        void AddTableForWhichToFilterOutRows(string tableName);
        void AddRowsForTableForWhichToFilterOutRows(int[] rowNumbers);

        IResultSet Execute();
    }
}

/*
 * GROUP BY takes one or more bare or table-qualified columns, and Execute is offered only after at
 * least one column.
 */
namespace ValmeVex.Data.MemoryDB
{
    /* GROUP BY */

    public interface IGROUPBY
    {
        IGROUPBYCOLUMN COLUMN(string columnName);
        IGROUPBYCOLUMN COLUMN(string tableName, string columnName);
    }

    /* COLUMN */

    public interface IGROUPBYCOLUMN
    {
        IGROUPBYCOLUMN COLUMN(string columnName);
        IGROUPBYCOLUMN COLUMN(string tableName, string columnName);

        /// <summary>
        /// Execute sits on the column step, so a GROUP BY with no columns cannot be executed.
        /// </summary>
        IResultSet Execute();
    }
}

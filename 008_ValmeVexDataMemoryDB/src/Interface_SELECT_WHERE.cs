/*
 * Defines the WHERE grammar, where each condition names a column, bare or table-qualified, and
 * compares it with EQUALSTO or IN. Conditions are joined by AND, and a finished condition can go
 * on to GROUP BY or Execute. ONLYIF takes a bool ahead of a condition, and TABLEROWNUMBERS names a
 * table whose rows are then picked by row number through IN.
 */
namespace ValmeVex.Data.MemoryDB
{
    /* WHERE */

    public interface IWHERE
    {
        /// <summary>
        /// ONLYIF leads only to a column or row-number step, so it must be followed by a condition.
        /// </summary>
        ICONDITIONONLYIF ONLYIF(bool onlyIF);

        ICONDITIONCOLUMN COLUMN(string columnName);
        ICONDITIONTABLECOLUMN COLUMN(string tableName, string columnName);

        /// <summary>
        /// TABLEROWNUMBERS is followed by IN with an int array of row numbers instead of column
        /// values.
        /// </summary>
        ICONDITIONTABLEROWNUMBERS TABLEROWNUMBERS(string tableName);
    }

    /* AND */

    public interface ICONDITIONAND
    {
        ICONDITIONONLYIF ONLYIF(bool onlyIF);

        ICONDITIONCOLUMN COLUMN(string columnName);
        ICONDITIONTABLECOLUMN COLUMN(string tableName, string columnName);

        ICONDITIONTABLEROWNUMBERS TABLEROWNUMBERS(string tableName);
    }

    /* AND ONLYIF */

    public interface ICONDITIONANDONLYIF
    {
        ICONDITIONCOLUMN COLUMN(string columnName);
        ICONDITIONTABLECOLUMN COLUMN(string tableName, string columnName);

        ICONDITIONTABLEROWNUMBERS TABLEROWNUMBERS(string tableName);
    }

    /* ONLYIF */

    public interface ICONDITIONONLYIF
    {
        ICONDITIONCOLUMN COLUMN(string columnName);
        ICONDITIONTABLECOLUMN COLUMN(string tableName, string columnName);

        ICONDITIONTABLEROWNUMBERS TABLEROWNUMBERS(string tableName);
    }

    /* COLUMN */

    public interface ICONDITIONCOLUMN
    {
        ICONDITIONEQUALS EQUALSTO(object value);
        /// <summary>
        /// IN takes several values for one column; EQUALSTO takes one.
        /// </summary>
        ICONDITIONIN IN(object[] values);
    }

    /* TABLE COLUMN */

    public interface ICONDITIONTABLECOLUMN
    {
        ICONDITIONEQUALS EQUALSTO(object value);
        ICONDITIONIN IN(object[] values);
    }

    /* EQUALS */

    public interface ICONDITIONEQUALS
    {
        /// <summary>
        /// A finished condition can add another with AND, move to GROUP BY or execute.
        /// </summary>
        ICONDITIONAND AND { get; }
        IGROUPBY GROUPBY { get; }
        IResultSet Execute();
    }

    /* IN */

    public interface ICONDITIONIN
    {
        ICONDITIONAND AND { get; }
        IGROUPBY GROUPBY { get; }
        IResultSet Execute();
    }

    /* TABLE ROW NUMBERS */

    public interface ICONDITIONTABLEROWNUMBERS
    {
        /// <summary>
        /// This IN takes row numbers, unlike the column IN steps, which take object values.
        /// </summary>
        ICONDITIONIN IN(int[] rowNumbers);
    }
}

/*
 * Defines the join grammar: after INNERJOIN or LEFTJOIN, ON requires a table-qualified left
 * column, EQUALSTO, and a table-qualified right column. From the right column a query can AND
 * another condition, start another join, open WHERE or execute.
 */
namespace ValmeVex.Data.MemoryDB
{
    /* INNER JOIN */

    public interface IINNERJOIN
    {
        IJOINON ON { get; }
    }

    /* LEFT JOIN */

    public interface ILEFTJOIN
    {
        IJOINON ON { get; }
    }

    /* ON */

    public interface IJOINON
    {
        IJOINCONDITIONCOLUMNLHS COLUMN(string tableName, string columnName);
    }

    /* COLUMN (LHS) */

    public interface IJOINCONDITIONCOLUMNLHS
    {
        IJOINCONDITIONEQUALS EQUALSTO { get; }
    }

    /* EQUALS */

    public interface IJOINCONDITIONEQUALS
    {
        IJOINCONDITIONCOLUMNRHS COLUMN(string tableName, string columnName);
    }

    /* COLUMN (RHS) */

    public interface IJOINCONDITIONCOLUMNRHS
    {
        /// <summary>
        /// Starting another join from here lets several joins be chained, each with its own ON
        /// conditions.
        /// </summary>
        IINNERJOIN INNERJOIN(string tableName);
        ILEFTJOIN LEFTJOIN(string tableName);
        /// <summary>
        /// AND leads back to a left column, so every extra condition is again a column EQUALSTO
        /// column pair.
        /// </summary>
        IJOINCONDIONAND AND { get; }
        IWHERE WHERE { get; }
        IResultSet Execute ();
    }

    /* AND */

    public interface IJOINCONDIONAND
    {
        IJOINCONDITIONCOLUMNLHS COLUMN(string tableName, string columnName);
    }
}

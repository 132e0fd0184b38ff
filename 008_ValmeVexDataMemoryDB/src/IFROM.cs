/*
 * After FROM, a query can add inner or left joins, open a WHERE clause or GROUP BY, or execute
 * straight away.
 */
namespace ValmeVex.Data.MemoryDB
{
    /* FROM */

    public interface IFROM
    {
        IINNERJOIN INNERJOIN(string tableName);
        ILEFTJOIN LEFTJOIN(string tableName);

        IWHERE WHERE { get; }

        IGROUPBY GROUPBY { get; }

        IResultSet Execute();
    }
}

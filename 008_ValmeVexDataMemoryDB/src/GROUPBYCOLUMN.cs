/*
 * Lets a grouping chain add more columns, plain or table-qualified, and run the query with
 * Execute. Each column is recorded as a table-name and column pair on the shared builder.
 */
namespace ValmeVex.Data.MemoryDB
{
    internal class GROUPBYCOLUMN : IGROUPBYCOLUMN
    {
        internal GROUPBYCOLUMN(ISELECTInternals select)
        {
            _select = select;
        }

        public IGROUPBYCOLUMN COLUMN(string columnName)
        {
            // The empty table name stands for an unqualified column and keeps the two recorded
            // lists the same length.
            _select.AddGROUPBYColumnTableName("");
            _select.AddGROUPBYColumn(columnName);
            return new GROUPBYCOLUMN(_select);
        }

        public IGROUPBYCOLUMN COLUMN(string tableName, string columnName)
        {
            _select.AddGROUPBYColumnTableName(tableName);
            _select.AddGROUPBYColumn(columnName);
            return new GROUPBYCOLUMN(_select);
        }

        public IResultSet Execute()
        {
            return _select.Execute();
        }

        private ISELECTInternals _select;
    }
}

/*
 * First grouping step. Each COLUMN call records one table name and one column name on the shared
 * builder, then returns GROUPBYCOLUMN to add more columns or execute.
 */
namespace ValmeVex.Data.MemoryDB
{
    internal class GROUPBY : IGROUPBY
    {
        internal GROUPBY(ISELECTInternals select)
        {
            _select = select;
        }

        public IGROUPBYCOLUMN COLUMN(string columnName)
        {
            // An unqualified column is recorded with an empty table name, so each column still
            // gets exactly one table-name entry.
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

        private ISELECTInternals _select;
    }
}

/*
 * Reached after ONLYIF, it carries on the condition chain. COLUMN records a plain or
 * table-qualified filter column, and TABLEROWNUMBERS records a table to filter by row number. Each
 * records on the shared builder and returns the wrapper that takes the values.
 */
namespace ValmeVex.Data.MemoryDB
{
    internal class CONDITIONONLYIF : ICONDITIONONLYIF
    {
        internal CONDITIONONLYIF(ISELECTInternals select)
        {
            _select = select;
        }

        #region ICONDITIONONLYIF Members

        public ICONDITIONCOLUMN COLUMN(string columnName)
        {
            _select.AddFilterColumn(columnName);
            return new CONDITIONCOLUMN(_select);
        }

        public ICONDITIONTABLECOLUMN COLUMN(string tableName, string columnName)
        {
            _select.AddFilterColumn(tableName, columnName);
            return new CONDITIONTABLECOLUMN(_select);
        }

        public ICONDITIONTABLEROWNUMBERS TABLEROWNUMBERS(string tableName)
        {
            _select.AddTableForWhichToFilterOutRows(tableName);
            return new CONDITIONTABLEROWNUMBERS(_select);
        }

        #endregion
        private ISELECTInternals _select;
    }
}

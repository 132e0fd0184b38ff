/*
 * Offers the same next-condition steps as CONDITIONAND, without ONLYIF. Each call records one of
 * three things on the shared select builder: a plain filter column, a table-qualified filter
 * column, or a table whose rows are filtered by number. It then hands the builder to the wrapper
 * that takes the values.
 */
namespace ValmeVex.Data.MemoryDB
{
    internal class CONDITIONANDONLYIF : ICONDITIONANDONLYIF
    {
        internal CONDITIONANDONLYIF(ISELECTInternals select)
        {
            _select = select;
        }

        #region ICONDITIONANDONLYIF Members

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

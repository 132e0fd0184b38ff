/*
 * Continues a WHERE chain after AND. Each method records the next condition's target on the shared
 * select builder and returns the wrapper for the next step. ONLYIF instead sets the AND flag from
 * its argument.
 */
namespace ValmeVex.Data.MemoryDB
{
    internal class CONDITIONAND : ICONDITIONAND
    {
        internal CONDITIONAND(ISELECTInternals select)
        {
            _select = select;
        }

        /// <summary>
        /// The AND getter that produced this object has already set the flag to true. Passing false
        /// here overwrites it with the caller's value.
        /// </summary>
        public ICONDITIONONLYIF ONLYIF(bool onlyIF)
        {
            _select.SetTakeANDFlag(onlyIF);
            return new CONDITIONONLYIF(_select);
        }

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

        private ISELECTInternals _select;
    }
}

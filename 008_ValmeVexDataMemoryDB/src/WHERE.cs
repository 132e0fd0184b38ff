/*
 * Starts the WHERE clause for a SELECT, recording each choice on the shared ISELECTInternals and
 * returning the next step object built on that same recorder.
 */
namespace ValmeVex.Data.MemoryDB
{
    /* WHERE */

    internal class WHERE : IWHERE
    {
        /// <summary>
        /// Every step created here gets this same recorder, so all conditions end up in one query.
        /// </summary>
        private ISELECTInternals _select;

        internal WHERE(ISELECTInternals select)
        {
            _select = select;
        }

        public ICONDITIONONLYIF ONLYIF(bool onlyIF)
        {
            // The flag is recorded before the condition it guards, which the following step then
            // adds.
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
            // Only the table is recorded here; its row numbers come later through the IN of the
            // returned step.
            _select.AddTableForWhichToFilterOutRows(tableName);
            return new CONDITIONTABLEROWNUMBERS(_select);
        }
    }
}

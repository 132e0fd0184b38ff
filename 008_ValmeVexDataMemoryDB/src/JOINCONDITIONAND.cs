/*
 * Adds another column pair to the current join condition. COLUMN records the left-hand table and
 * column, then leads through EQUALSTO to the right-hand column.
 */
namespace ValmeVex.Data.MemoryDB
{
    internal class JOINCONDITIONAND : IJOINCONDIONAND
    {
        internal JOINCONDITIONAND(ISELECTInternals select)
        {
            _select = select;
        }

        #region IJOINCONDIONAND Members

        public IJOINCONDITIONCOLUMNLHS COLUMN(string tableName, string columnName)
        {
            _select.AddJOINColumnLHS(tableName,columnName);
            return new JOINCONDITIONCOLUMNLHS(_select);
        }

        #endregion

        private ISELECTInternals _select;
    }
}

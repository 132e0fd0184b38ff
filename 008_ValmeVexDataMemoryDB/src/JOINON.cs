/*
 * Opens the ON clause of a join. COLUMN records the left-hand table and column on the shared
 * builder, and EQUALSTO then leads to the right-hand side.
 */
namespace ValmeVex.Data.MemoryDB
{
    internal class JOINON : IJOINON
    {
        internal JOINON(ISELECTInternals select)
        {
            _select = select;
        }

        #region IJOINON Members

        public IJOINCONDITIONCOLUMNLHS COLUMN(string tableName, string columnName)
        {
            _select.AddJOINColumnLHS(tableName,columnName);
            return new JOINCONDITIONCOLUMNLHS(_select);
        }

        #endregion

        private ISELECTInternals _select;
    }
}

/*
 * Records the right-hand table and column of a join condition on the shared builder. This
 * completes the pair begun by the left-hand COLUMN and moves to the stage that can continue or
 * execute.
 */
namespace ValmeVex.Data.MemoryDB
{
    internal class JOINCONDITIONEQUALS : IJOINCONDITIONEQUALS
    {
        internal JOINCONDITIONEQUALS(ISELECTInternals select)
        {
            _select = select;
        }
        #region IJOINCONDITIONEQUALS Members

        public IJOINCONDITIONCOLUMNRHS COLUMN(string tableName, string columnName)
        {
            _select.AddJOINColumnRHS(tableName,columnName);
            return new JOINCONDITIONCOLUMNRHS(_select);
        }

        #endregion

        private ISELECTInternals _select;
    }
}

/*
 * Sits between the left and right columns of a join condition. EQUALSTO records nothing; it only
 * hands the builder to the stage that takes the right-hand column.
 */
namespace ValmeVex.Data.MemoryDB
{
    internal class JOINCONDITIONCOLUMNLHS : IJOINCONDITIONCOLUMNLHS
    {
        internal JOINCONDITIONCOLUMNLHS(ISELECTInternals select)
        {
            _select = select;
        }

        #region IJOINCONDITIONCOLUMNLHS Members

        public IJOINCONDITIONEQUALS EQUALSTO
        {
            get 
            {
                return new JOINCONDITIONEQUALS(_select);
            }
        }

        #endregion

        private ISELECTInternals _select;
    }
}

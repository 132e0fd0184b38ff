/*
 * Holds the builder after an inner-join table is recorded. ON moves on to the join condition
 * without recording anything.
 */
namespace ValmeVex.Data.MemoryDB
{
    internal class INNERJOIN : IINNERJOIN
    {
        internal INNERJOIN(ISELECTInternals select)
        {
            _select = select;
        }

        public IJOINON ON
        {
            get 
            {
                return new JOINON(_select);
            }
        }

        private ISELECTInternals _select;
    }
}

/*
 * Same as INNERJOIN, for left joins: the table is already recorded, and ON starts a new condition
 * stage over the shared builder.
 */
namespace ValmeVex.Data.MemoryDB
{
    internal class LEFTJOIN : ILEFTJOIN
    {
        internal LEFTJOIN(ISELECTInternals select)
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

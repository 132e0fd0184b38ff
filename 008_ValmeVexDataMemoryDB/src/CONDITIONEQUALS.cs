/*
 * Stage reached after an equality filter. From here the query can take another condition or a
 * grouping, or run through the shared builder.
 */
namespace ValmeVex.Data.MemoryDB
{
    internal class CONDITIONEQUALS : ICONDITIONEQUALS
    {
        internal CONDITIONEQUALS(ISELECTInternals select)
        {
            _select = select;
        }

        public ICONDITIONAND AND
        {
            // Reading AND has a side effect: it sets the builder's AND flag to true before the
            // next condition is recorded.
            get
            {
                _select.SetTakeANDFlag(true);
                return new CONDITIONAND(_select);
            }
        }

        public IGROUPBY GROUPBY
        {
            get
            {
                return new GROUPBY(_select);
            }
        }

        public IResultSet Execute()
        {
            return _select.Execute();
        }

        private ISELECTInternals _select;
    }
}

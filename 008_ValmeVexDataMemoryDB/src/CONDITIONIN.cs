/*
 * Works like CONDITIONEQUALS but follows IN lists and row-number filters. Its AND getter sets the
 * builder's AND flag to true each time it is read, and Execute runs the query on the shared
 * builder.
 */
namespace ValmeVex.Data.MemoryDB
{
    internal class CONDITIONIN : ICONDITIONIN
    {
        internal CONDITIONIN(ISELECTInternals select)
        {
            _select = select;
        }

        public ICONDITIONAND AND
        {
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

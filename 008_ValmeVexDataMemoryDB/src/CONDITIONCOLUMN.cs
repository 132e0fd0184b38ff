/*
 * Second step of a filter on an unqualified column. It records the allowed values on the shared
 * builder and moves to the stage that can add AND, GROUPBY or Execute.
 */
namespace ValmeVex.Data.MemoryDB
{
    internal class CONDITIONCOLUMN : ICONDITIONCOLUMN
    {
        internal CONDITIONCOLUMN(ISELECTInternals select)
        {
            _select = select;
        }

        /// <summary>
        /// A single value is wrapped in a one-element array, so equality goes down the same
        /// recording path as IN.
        /// </summary>
        public ICONDITIONEQUALS EQUALSTO(object value)
        {
            _select.AddFilterColumnValues(new object[] { value });

            return new CONDITIONEQUALS(_select);
        }

        public ICONDITIONIN IN(object[] values)
        {
            _select.AddFilterColumnValues(values);
            return new CONDITIONIN(_select);
        }

        private ISELECTInternals _select;

    }
}

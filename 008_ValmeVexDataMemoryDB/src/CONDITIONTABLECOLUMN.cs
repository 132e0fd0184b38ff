/*
 * Value step for a table-qualified filter column. The values are recorded on the shared builder
 * just as CONDITIONCOLUMN records them for unqualified columns.
 */
namespace ValmeVex.Data.MemoryDB
{
    internal class CONDITIONTABLECOLUMN : ICONDITIONTABLECOLUMN
    {
        internal CONDITIONTABLECOLUMN(ISELECTInternals select)
        {
            _select = select;
        }

        /// <summary>
        /// One value becomes a one-element array, so equality and IN share the same recording call.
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

/*
 * One row of a ResultSet. SetValues stores the array reference and Values returns that same array,
 * so a change made through either side is seen by both.
 */
namespace ValmeVex.Data.MemoryDB
{
    internal class ResultSetRow : IResultSetRow,IResultSetRowInternals
    {
        private object[] _values;

        #region IResultSetRow Members

        public object[] Values
        {
            get
            {
                return _values;
            }
        }

        #endregion

        #region IResultSetRowInternals Members

        public void SetValues(object[] values)
        {
            _values = values;
        }

        #endregion
    }
}

/*
 * Reached once a join condition's right-hand column is recorded. From here the chain can start
 * another inner or left join, add a further column pair with AND, move to WHERE, or run the query.
 */
namespace ValmeVex.Data.MemoryDB
{
    internal class JOINCONDITIONCOLUMNRHS : IJOINCONDITIONCOLUMNRHS
    {
        internal JOINCONDITIONCOLUMNRHS(ISELECTInternals select)
        {
            _select = select;
        }
        #region IJOINCONDITIONCOLUMNRHS Members

        public IINNERJOIN INNERJOIN(string tableName)
        {
            _select.AddINNERJOINTableName(tableName);
            return new INNERJOIN(_select);
        }

        public ILEFTJOIN LEFTJOIN(string tableName)
        {
            _select.AddLEFTJOINTableName(tableName);
            return new LEFTJOIN(_select);
        }

        /// <summary>
        /// Unlike the AND in a WHERE chain, this getter sets no flag on the builder; it only
        /// returns a new JOINCONDITIONAND.
        /// </summary>
        public IJOINCONDIONAND AND
        {
            get
            {
                return new JOINCONDITIONAND(_select);
            }
        }

        public IWHERE WHERE
        {
            get 
            {
                return new WHERE(_select);
            }
        }

        public IResultSet Execute()
        {
            return _select.Execute();
        }

        #endregion

        private ISELECTInternals _select;
    }
}

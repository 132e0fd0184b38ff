/*
 * Stage reached after the FROM table. INNERJOIN and LEFTJOIN record a joined table on the shared
 * builder and lead to its ON clause. WHERE and GROUPBY start new stages, and Execute runs the
 * query.
 */
namespace ValmeVex.Data.MemoryDB
{
    internal class FROM : IFROM
    {
        internal FROM(ISELECTInternals select)
        {
            _select = select;
        }

        #region IFROM Members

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
        /// Builds a new WHERE stage on each read without recording anything on the builder.
        /// </summary>
        public IWHERE WHERE
        {
            get 
            {
                return new WHERE(_select);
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
        #endregion
        private ISELECTInternals _select;

    }
}

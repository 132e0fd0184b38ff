/*
 * Serves as the builder step after a table-qualified column in a SELECT statement. Its two COLUMN
 * overloads hand the work to the ISELECT view of the shared state object. The sum, literal,
 * template and FROM methods write into ISELECTInternals directly, as the other steps do. Each
 * method returns a new step over the same state, so the statement is assembled in call order.
 */
using ValmeVex.Diagnostics;

namespace ValmeVex.Data.MemoryDB
{
    class SELECTTABLECOLUMN : ISELECTTABLECOLUMN
    {
        ISELECTInternals _select;

        internal SELECTTABLECOLUMN(ISELECTInternals select)
        {
            _select = select;
        }

        public ISELECTCOLUMNALIAS AS(string aliasName)
        {
            _select.AddColumnAlias(aliasName);
            return new SELECTCOLUMNALIAS(_select);
        }

        /// <summary>
        /// Records the column through the ISELECT view of the shared state and drops the step that
        /// call returns, building a new one here over the same state.
        /// </summary>
        public ISELECTCOLUMN COLUMN(string columnName)
        {
            (_select as ISELECT).COLUMN(columnName);
            return new SELECTCOLUMN(_select);
        }

        /// <summary>
        /// This overload delegates the same way for a table-qualified column; the ISELECT
        /// implementation records both the table name and the column.
        /// </summary>
        public ISELECTTABLECOLUMN COLUMN(string tableName, string columnName)
        {
            (_select as ISELECT).COLUMN(tableName, columnName);
            return new SELECTTABLECOLUMN(_select);
        }

        public ISELECTSUMCOLUMN SUM(string columnName)
        {
            _select.AddColumnTableName("");
            _select.AddColumn(columnName, SELECT.AggregateTypes.SUM);
            _select.AddColumnAlias("SUM(" + columnName + ")");

            return new SELECTSUMCOLUMN(_select);
        }

        public ISELECTSUMCOLUMN SUM(string tableName, string columnName)
        {
            _select.AddColumnTableName(tableName);
            _select.AddColumn(columnName, SELECT.AggregateTypes.SUM);
            _select.AddColumnAlias("SUM(" + tableName + "." + columnName +  ")");

            return new SELECTSUMCOLUMN(_select);
        }

        public ISELECTLITERALVALUE VALUE(object value)
        {
            _select.AddColumnTableName(null);
            _select.AddColumn(null, SELECT.AggregateTypes.NONE);
            _select.AddSelectLiteralValue(value);

            return new SELECTLITERALVALUE(_select);
        }

        public ISELECTSTRINGTEMPLATE STRINGTEMPLATE(string template)
        {
            _select.AddColumnTableName(null);
            _select.AddColumn(null, SELECT.AggregateTypes.NONE);
            _select.AddSelectStringTemplate(template);

            return new SELECTSTRINGTEMPLATE(_select);
        }

        public IFROM FROM(string tableName)
        {
            _select.SetFROMTableName(tableName);

            return new FROM(_select);
        }
    }
}

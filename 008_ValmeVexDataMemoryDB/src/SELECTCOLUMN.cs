/*
 * Acts as the builder step that follows a plain column in a fluent SELECT statement. Each method
 * writes its part of the query into the shared ISELECTInternals object and returns a new step
 * whose interface decides what may come next, so the step objects hold no state of their own. A
 * column is recorded as a table name first and then as the name with its aggregate kind. FROM
 * closes the column list and passes the same state on.
 */
using ValmeVex.Diagnostics;

namespace ValmeVex.Data.MemoryDB
{
    class SELECTCOLUMN : ISELECTCOLUMN
    {
        /// <summary>
        /// State of the whole statement, shared by every step created from it.
        /// </summary>
        ISELECTInternals _select;

        internal SELECTCOLUMN(ISELECTInternals select)
        {
            _select = select;
        }

        public ISELECTCOLUMNALIAS AS(string aliasName)
        {
            _select.AddColumnAlias(aliasName);
            return new SELECTCOLUMNALIAS(_select);
        }

        public ISELECTCOLUMN COLUMN(string columnName)
        {
            _select.AddColumnTableName("");
            _select.AddColumn(columnName, SELECT.AggregateTypes.NONE);

            return new SELECTCOLUMN(_select);
        }

        public ISELECTTABLECOLUMN COLUMN(string tableName, string columnName)
        {
            _select.AddColumnTableName(tableName);
            _select.AddColumn(columnName, SELECT.AggregateTypes.NONE);

            return new SELECTTABLECOLUMN(_select);
        }

        public ISELECTSUMCOLUMN SUM(string columnName)
        {
            _select.AddColumnTableName("");
            _select.AddColumn(columnName, SELECT.AggregateTypes.SUM);
            // For example, SUM("Amount") gets the default label "SUM(Amount)".
            _select.AddColumnAlias("SUM(" + columnName + ")");

            return new SELECTSUMCOLUMN(_select);
        }

        public ISELECTSUMCOLUMN SUM(string tableName, string columnName)
        {
            _select.AddColumnTableName(tableName);
            _select.AddColumn(columnName, SELECT.AggregateTypes.SUM);
            _select.AddColumnAlias("SUM(" + tableName + "." + columnName + ")");

            return new SELECTSUMCOLUMN(_select);
        }

        public ISELECTLITERALVALUE VALUE(object value)
        {
            // A literal has no table or column, so null placeholders keep its position in the
            // column lists.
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

/*
 * Provides the builder step that follows a string template in a SELECT column list. The template
 * text was recorded before this step existed, so AS labels the template column. The other methods
 * append more columns, sums, literals or templates to the shared ISELECTInternals state. Each call
 * returns a new step over that same state, and FROM hands it to the FROM stage once the column
 * list is complete.
 */
using ValmeVex.Diagnostics;

namespace ValmeVex.Data.MemoryDB
{
    class SELECTSTRINGTEMPLATE : ISELECTSTRINGTEMPLATE
    {
        ISELECTInternals _select;
        internal SELECTSTRINGTEMPLATE(ISELECTInternals select)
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
            // Literal and template entries share null table and column placeholders; only the
            // value or template stored afterwards differs between them.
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
            // The FROM step is built before the table name is stored; both refer to the same state
            // object.
            var result = new FROM(_select);
            _select.SetFROMTableName(tableName);
            return result;
        }
    }
}

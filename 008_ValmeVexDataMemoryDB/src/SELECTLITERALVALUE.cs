/*
 * Works as the builder step that follows a constant value in the column list of a SELECT
 * statement. VALUE stored the value before this step was created, so AS here labels that constant,
 * and the other methods add further columns or finish with FROM. Every method writes into the
 * shared ISELECTInternals object and returns a new step over it, keeping the table-name and column
 * records paired for each entry.
 */
using ValmeVex.Diagnostics;

namespace ValmeVex.Data.MemoryDB
{
    class SELECTLITERALVALUE : ISELECTLITERALVALUE
    {
        /// <summary>
        /// Each step receives the same reference to this state, so writes made here are seen by
        /// later steps.
        /// </summary>
        ISELECTInternals _select;
        internal SELECTLITERALVALUE(ISELECTInternals select)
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
            // Null table and column entries take the place of a source column, which a literal
            // lacks; the value itself is stored separately right after.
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

/*
 * Serves as the builder step reached after AS has labelled the previous column. It has no AS of
 * its own, so a second alias cannot follow directly. Its methods add the next column, aggregate,
 * literal or template to the shared ISELECTInternals state, or move on to FROM, and each returns a
 * fresh step object over that same state. The statement's data lives only in that state, which
 * every step writes in the same order: table name, then column, then any alias or value.
 */
using ValmeVex.Diagnostics;

namespace ValmeVex.Data.MemoryDB
{
    class SELECTCOLUMNALIAS : ISELECTCOLUMNALIAS
    {
        ISELECTInternals _select;
        internal SELECTCOLUMNALIAS(ISELECTInternals select)
        {
            _select = select;
        }

        /// <summary>
        /// An empty table name is added here, as in the other steps, so the table-name list gains an
        /// entry for this column.
        /// </summary>
        public ISELECTCOLUMN COLUMN(string columnName)
        {
            _select.AddColumnTableName("");
            _select.AddColumn(columnName, SELECT.AggregateTypes.NONE);

            return new SELECTCOLUMN(_select);
        }

        public ISELECTTABLECOLUMN COLUMN(string tableName, string columnName)
        {
            // The table name is stored as given, where the one-argument overload stores an empty
            // one.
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
            // With a table, the default label includes it, so SUM("Orders", "Amount") is labelled
            // "SUM(Orders.Amount)".
            _select.AddColumnAlias("SUM(" + tableName + "." + columnName + ")");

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

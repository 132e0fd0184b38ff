/*
 * Acts as the builder step reached after SUM has added an aggregated column to a SELECT statement.
 * SUM stores a default label of the form SUM(column) or SUM(table.column) for every sum, and AS
 * here lets the caller pass another alias to the shared state. The other methods add further
 * entries or move to FROM, each writing to the same ISELECTInternals object and returning a new
 * step over it.
 */
using ValmeVex.Diagnostics;

namespace ValmeVex.Data.MemoryDB
{
    class SELECTSUMCOLUMN : ISELECTSUMCOLUMN
    {
        ISELECTInternals _select;

        internal SELECTSUMCOLUMN(ISELECTInternals select)
        {
            _select = select;
        }

        public ISELECTCOLUMNALIAS AS(string aliasName)
        {
            // Called after SUM, this passes a second alias to AddColumnAlias on top of the default
            // one.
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
            // Only the aggregate kind differs from COLUMN; the table-name entry and the column are
            // stored the same way.
            _select.AddColumn(columnName, SELECT.AggregateTypes.SUM);
            _select.AddColumnAlias("SUM(" + columnName + ")");

            return new SELECTSUMCOLUMN(_select);
        }

        public ISELECTSUMCOLUMN SUM(string tableName, string columnName)
        {
            _select.AddColumnTableName(tableName);
            // Tracing SUM("Sales", "Total"): table "Sales", then column "Total" with SUM, then
            // alias "SUM(Sales.Total)".
            _select.AddColumn(columnName, SELECT.AggregateTypes.SUM);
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
            var result = new FROM(_select);
            _select.SetFROMTableName(tableName);
            return result;
        }
    }
}

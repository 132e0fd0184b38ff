/*
 * Rebuilds a table that was split into several tables as a derived-table SQL fragment. The
 * fragment selects every original column from the parts, chained by inner joins on SI_UQE_ID, and
 * is aliased back to the original table name.
 */
using System;
using System.Linq;

namespace Evdavia.VIPSQL.VIPSpecific
{
    class SplitTable
    {
        public string TableName { get; set; }
        public string[] FullTableColumnNames { get; set; }
        public bool WasTableSplit { get; set; }
        public string[] SplitTableNames { get; set; }

        public string GetDerivedTableSql()
        {

            // Double-quotes each column name, so columns A and B become "A","B".
            var columns = String.Join(",",
                FullTableColumnNames.Select(columnName => "\"" + columnName + "\"").ToArray());
            var sql = "(SELECT " + columns + " FROM ";
            for (int i = 0; i < SplitTableNames.Length; i++)
            {
                if (i == 0)
                {
                    var tableName = SplitTableNames[i];
                    sql += tableName;
                    continue;
                }
                // Each table joins only its predecessor. Tables T1 and T2 give "FROM T1 INNER JOIN
                // T2 ON T1.SI_UQE_ID = T2.SI_UQE_ID".
                var previousTableName = SplitTableNames[i - 1];
                var currentTableName = SplitTableNames[i];

                sql += " INNER JOIN " + currentTableName + " ON " + previousTableName + ".SI_UQE_ID = " + currentTableName + ".SI_UQE_ID \r\n";
            }
            // The quoted alias lets outer queries use the fragment in place of the original table.
            sql += ") AS \"" + TableName + "\"";
            return sql;
        }
    }
}

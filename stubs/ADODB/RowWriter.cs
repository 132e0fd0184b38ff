// Part of the ADO Recordset stand-in: writes an added, changed or deleted row back to its base table
// with a parameterised INSERT, UPDATE or DELETE over ODBC.
using System;
using System.Collections.Generic;
using System.Data.Odbc;
using System.Linq;

namespace ADODB
{
    internal static class RowWriter
    {
        private static bool IsWhole(DataTypeEnum t) => t == DataTypeEnum.adInteger || t == DataTypeEnum.adBigInt || t == DataTypeEnum.adSmallInt;

        internal static void Write(Recordset rs, Connection conn, Row row)
        {
            string table = rs.BaseTable();
            var defs = rs.Defs;
            // Columns of the base table only (a joined column or an expression is not written).
            var cols = Enumerable.Range(0, defs.Count)
                .Where(i => string.IsNullOrEmpty(defs[i].BaseTable) || string.Equals(defs[i].BaseTable, table, StringComparison.OrdinalIgnoreCase)).ToList();
            Func<int, string> col = i => Recordset.Quote(string.IsNullOrEmpty(defs[i].BaseColumn) ? defs[i].Name : defs[i].BaseColumn);
            var prms = new List<object>();
            string sql;
            if (row.IsDeleted || !row.IsNew)
            {
                var keys = cols.Where(i => defs[i].IsKey).ToList();
                if (keys.Count == 0) keys = cols.Where(i => (defs[i].Attributes & (int)FieldAttributeEnum.adFldLong) == 0).ToList();
                var orig = row.Original ?? row.Values;
                var where = keys.Select(i => orig[i] is DBNull ? col(i) + " IS NULL" : col(i) + " = ?").ToList();
                var whereVals = keys.Where(i => !(orig[i] is DBNull)).Select(i => orig[i]).ToList();
                if (row.IsDeleted)
                    sql = "DELETE FROM " + Recordset.Quote(table) + " WHERE " + string.Join(" AND ", where);
                else
                {
                    var changed = cols.Where(i => !Equals(orig[i], row.Values[i])).ToList();
                    if (changed.Count == 0) return;
                    sql = "UPDATE " + Recordset.Quote(table) + " SET " + string.Join(", ", changed.Select(i => col(i) + " = ?")) + " WHERE " + string.Join(" AND ", where);
                    prms.AddRange(changed.Select(i => row.Values[i]));
                }
                prms.AddRange(whereVals);
            }
            else
            {
                var set = cols.Where(i => !(row.Values[i] is DBNull)).ToList();
                sql = set.Count == 0
                    ? "INSERT INTO " + Recordset.Quote(table) + " DEFAULT VALUES"
                    : "INSERT INTO " + Recordset.Quote(table) + " (" + string.Join(", ", set.Select(col)) + ") VALUES (" + string.Join(", ", set.Select(i => "?")) + ")";
                prms.AddRange(set.Select(i => row.Values[i]));
            }
            int n;
            try
            {
                using (var cmd = conn.NewCommand(sql))
                {
                    foreach (var p in prms) cmd.Parameters.Add(new OdbcParameter { Value = p });
                    n = cmd.ExecuteNonQuery();
                }
                if (row.IsNew)
                {
                    int auto = cols.Where(i => (defs[i].IsAutoIncrement || (defs[i].IsKey && IsWhole(defs[i].Type))) && row.Values[i] is DBNull).DefaultIfEmpty(-1).First();
                    if (auto >= 0)
                        using (var cmd = conn.NewCommand(conn.IsSqlite ? "SELECT last_insert_rowid()" : "SELECT @@IDENTITY"))
                            row.Values[auto] = Recordset.Coerce(cmd.ExecuteScalar(), defs[auto].Type);
                }
            }
            catch (Exception ex) { throw Connection.Raise(conn.Fail(ex)); }
            if (n == 0 && !row.IsNew) throw Connection.Raise(new Error(-2147217864, "Row cannot be located for updating. Some values may have been changed since it was last read."));
        }
    }
}

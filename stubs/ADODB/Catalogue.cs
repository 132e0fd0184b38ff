// Part of the ADO Connection stand-in: OpenSchema's rowsets (tables, columns, indexes, catalogs) read
// from the database's own catalogue. SQLite names its tables in sqlite_master and its indexes in
// PRAGMA index_list; other databases answer INFORMATION_SCHEMA. Columns come from the driver's
// description of each table's result set.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace ADODB
{
    internal static class Catalogue
    {
        internal class TableInfo { public string Catalog, Schema, Name, Type; }

        internal static List<TableInfo> Tables(Connection conn)
        {
            var list = new List<TableInfo>();
            string sql = conn.IsSqlite
                ? "SELECT NULL, NULL, name, CASE WHEN type = 'view' THEN 'VIEW' WHEN name LIKE 'sqlite%' THEN 'SYSTEM TABLE' ELSE 'TABLE' END FROM sqlite_master WHERE type IN ('table', 'view') ORDER BY name"
                : "SELECT TABLE_CATALOG, TABLE_SCHEMA, TABLE_NAME, CASE WHEN TABLE_TYPE LIKE '%VIEW%' THEN 'VIEW' ELSE 'TABLE' END FROM INFORMATION_SCHEMA.TABLES ORDER BY TABLE_NAME";
            try
            {
                using (var cmd = conn.NewCommand(sql))
                using (var rd = cmd.ExecuteReader())
                    while (rd.Read())
                        list.Add(new TableInfo { Catalog = rd.IsDBNull(0) ? null : rd.GetString(0), Schema = rd.IsDBNull(1) ? null : rd.GetString(1), Name = rd.GetString(2), Type = rd.GetString(3) });
            }
            catch (Exception ex) { throw Connection.Raise(conn.Fail(ex)); }
            return list;
        }

        internal class ColumnInfo { public string Name; public int Ordinal; public DataTypeEnum Type; public int Size; public byte Precision, Scale; public bool Nullable, IsKey, IsAutoIncrement; }

        internal static List<ColumnInfo> Columns(Connection conn, string table)
        {
            var list = new List<ColumnInfo>();
            try
            {
                using (var cmd = conn.NewCommand("SELECT * FROM " + Recordset.Quote(table) + " WHERE 1 = 0"))
                using (var rd = cmd.ExecuteReader(CommandBehavior.KeyInfo))
                {
                    var schema = rd.GetSchemaTable();
                    for (int i = 0; i < rd.FieldCount; i++)
                    {
                        DataRow s = schema.Rows[i];
                        int size = s["ColumnSize"] is int cs ? cs : 0;
                        list.Add(new ColumnInfo
                        {
                            Name = rd.GetName(i), Ordinal = i + 1, Size = size,
                            Type = Recordset.TypeOf(rd.GetFieldType(i), s["IsLong"] is bool l && l, size),
                            Precision = s["NumericPrecision"] is int p ? (byte)Math.Min(255, p) : (byte)0,
                            Scale = s["NumericScale"] is int sc ? (byte)Math.Min(255, sc) : (byte)0,
                            Nullable = !(s["AllowDBNull"] is bool n) || n,
                            IsKey = s["IsKey"] is bool k && k,
                            IsAutoIncrement = s["IsAutoIncrement"] is bool a && a,
                        });
                    }
                }
            }
            catch (Exception ex) { throw Connection.Raise(conn.Fail(ex)); }
            return list;
        }

        internal class IndexInfo { public string Name; public bool Unique, PrimaryKey; public List<string> Columns = new List<string>(); }

        internal static List<IndexInfo> Indexes(Connection conn, string table)
        {
            var list = new List<IndexInfo>();
            if (!conn.IsSqlite) return list;
            try
            {
                using (var cmd = conn.NewCommand("PRAGMA index_list(" + Recordset.Quote(table) + ")"))
                using (var rd = cmd.ExecuteReader())
                    while (rd.Read())
                        list.Add(new IndexInfo { Name = Convert.ToString(rd["name"]), Unique = Convert.ToInt32(rd["unique"]) != 0, PrimaryKey = rd.FieldCount > 3 && Convert.ToString(rd["origin"]) == "pk" });
                foreach (var ix in list)
                    using (var cmd = conn.NewCommand("PRAGMA index_info(" + Recordset.Quote(ix.Name) + ")"))
                    using (var rd = cmd.ExecuteReader())
                        while (rd.Read()) ix.Columns.Add(Convert.ToString(rd["name"]));
                // An INTEGER PRIMARY KEY is the row id and has no index entry of its own.
                var keys = Columns(conn, table).Where(c => c.IsKey).Select(c => c.Name).ToList();
                if (keys.Count > 0 && !list.Any(i => i.PrimaryKey))
                    list.Insert(0, new IndexInfo { Name = "PrimaryKey", Unique = true, PrimaryKey = true, Columns = keys });
            }
            catch (Exception ex) { throw Connection.Raise(conn.Fail(ex)); }
            return list;
        }

        private static bool Allowed(object[] r, int i, string value) =>
            r == null || i >= r.Length || r[i] == null || r[i] is DBNull || r[i] is System.Reflection.Missing || string.Equals(Convert.ToString(r[i]), value, StringComparison.OrdinalIgnoreCase);

        internal static Recordset OpenSchema(Connection conn, SchemaEnum schema, object[] r)
        {
            var rs = new Recordset();
            Action<string, DataTypeEnum> add = (n, t) => rs.Fields.Append(n, t, t == DataTypeEnum.adVarWChar ? 128 : 0, FieldAttributeEnum.adFldIsNullable);
            switch (schema)
            {
                case SchemaEnum.adSchemaCatalogs:
                    add("CATALOG_NAME", DataTypeEnum.adVarWChar); add("DESCRIPTION", DataTypeEnum.adVarWChar);
                    rs.Open();
                    string db = conn.Odbc.Database;
                    if (string.IsNullOrEmpty(db)) db = conn.IsSqlite ? "main" : conn.Odbc.DataSource;
                    if (Allowed(r, 0, db)) rs.AddNew(new object[] { "CATALOG_NAME" }, new object[] { db });
                    break;
                case SchemaEnum.adSchemaTables:
                case SchemaEnum.adSchemaViews:
                    foreach (var n in new[] { "TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "TABLE_TYPE", "TABLE_GUID", "DESCRIPTION" }) add(n, DataTypeEnum.adVarWChar);
                    rs.Open();
                    foreach (var t in Tables(conn))
                        if (Allowed(r, 0, t.Catalog) && Allowed(r, 1, t.Schema) && Allowed(r, 2, t.Name) && Allowed(r, 3, t.Type) && (schema == SchemaEnum.adSchemaTables || t.Type == "VIEW"))
                            rs.AddNew(new object[] { "TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "TABLE_TYPE" }, new object[] { t.Catalog, t.Schema, t.Name, t.Type });
                    break;
                case SchemaEnum.adSchemaColumns:
                    foreach (var n in new[] { "TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "COLUMN_NAME" }) add(n, DataTypeEnum.adVarWChar);
                    add("ORDINAL_POSITION", DataTypeEnum.adUnsignedInt); add("IS_NULLABLE", DataTypeEnum.adBoolean); add("DATA_TYPE", DataTypeEnum.adUnsignedSmallInt);
                    add("CHARACTER_MAXIMUM_LENGTH", DataTypeEnum.adUnsignedInt); add("NUMERIC_PRECISION", DataTypeEnum.adUnsignedSmallInt); add("NUMERIC_SCALE", DataTypeEnum.adSmallInt);
                    add("DESCRIPTION", DataTypeEnum.adVarWChar);
                    rs.Open();
                    foreach (var t in Tables(conn).Where(t => Allowed(r, 0, t.Catalog) && Allowed(r, 1, t.Schema) && Allowed(r, 2, t.Name)))
                        foreach (var c in Columns(conn, t.Name).Where(c => Allowed(r, 3, c.Name)))
                            rs.AddNew(new object[] { "TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "COLUMN_NAME", "ORDINAL_POSITION", "IS_NULLABLE", "DATA_TYPE", "CHARACTER_MAXIMUM_LENGTH", "NUMERIC_PRECISION", "NUMERIC_SCALE" },
                                new object[] { t.Catalog, t.Schema, t.Name, c.Name, c.Ordinal, c.Nullable, (int)c.Type, c.Size, c.Precision, c.Scale });
                    break;
                case SchemaEnum.adSchemaIndexes:
                    foreach (var n in new[] { "TABLE_NAME", "INDEX_NAME", "COLUMN_NAME" }) add(n, DataTypeEnum.adVarWChar);
                    add("PRIMARY_KEY", DataTypeEnum.adBoolean); add("UNIQUE", DataTypeEnum.adBoolean); add("ORDINAL_POSITION", DataTypeEnum.adUnsignedInt);
                    rs.Open();
                    foreach (var t in Tables(conn).Where(t => t.Type == "TABLE" && Allowed(r, 4, t.Name)))
                        foreach (var ix in Indexes(conn, t.Name).Where(i => Allowed(r, 2, i.Name)))
                            for (int i = 0; i < ix.Columns.Count; i++)
                                rs.AddNew(new object[] { "TABLE_NAME", "INDEX_NAME", "COLUMN_NAME", "PRIMARY_KEY", "UNIQUE", "ORDINAL_POSITION" }, new object[] { t.Name, ix.Name, ix.Columns[i], ix.PrimaryKey, ix.Unique, i + 1 });
                    break;
                default:
                    // Cubes, dimensions and measures are OLAP rowsets, which an ODBC source has not.
                    throw Connection.Raise(new Error(3251, "Object or provider is not capable of performing requested operation."));
            }
            rs.MoveFirst();
            return rs;
        }
    }
}

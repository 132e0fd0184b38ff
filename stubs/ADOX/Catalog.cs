// Stands in for ADO Extensions for DDL and Security (ADOX): the catalogue of the database an ADODB
// connection reaches, read through the ADODB stand-in's OpenSchema, and tables and columns appended
// or dropped with CREATE TABLE, ALTER TABLE ADD and DROP TABLE.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;

namespace ADOX
{
    public enum DataTypeEnum
    {
        adSmallInt = 2, adInteger = 3, adSingle = 4, adDouble = 5, adCurrency = 6, adDate = 7, adBoolean = 11, adTinyInt = 16,
        adUnsignedTinyInt = 17, adBigInt = 20, adGUID = 72, adBinary = 128, adChar = 129, adWChar = 130, adNumeric = 131,
        adDBTimeStamp = 135, adVarChar = 200, adLongVarChar = 201, adVarWChar = 202, adLongVarWChar = 203, adVarBinary = 204, adLongVarBinary = 205
    }
    public enum ColumnAttributesEnum { adColFixed = 1, adColNullable = 2 }

    [ProgId("ADOX.Catalog")]
    public class Catalog
    {
        private ADODB.Connection mConn;

        public object ActiveConnection
        {
            get => mConn;
            set
            {
                if (value is string s) { mConn = new ADODB.Connection(); mConn.Open(s); }
                else mConn = (ADODB.Connection)value;
            }
        }

        public void let_ActiveConnection(object pVal) => ActiveConnection = pVal;

        // Makes the database its connection string names; the SQLite driver makes the file when it connects.
        public object Create(string ConnectString)
        {
            ActiveConnection = ConnectString;
            return mConn;
        }

        internal ADODB.Connection Conn => mConn ?? throw new COMException("Operation is not allowed when the object is closed.", 3704);

        public Tables Tables => new Tables(this);
        public Views Views => new Views(this);

        internal void Exec(string sql) { object n = null; Conn.Execute(sql, ref n); }
    }

    public class Tables : IEnumerable
    {
        private readonly Catalog mCat;
        private readonly List<Table> mItems;

        internal Tables(Catalog cat)
        {
            mCat = cat;
            var rs = cat.Conn.OpenSchema(ADODB.SchemaEnum.adSchemaTables);
            mItems = new List<Table>();
            while (!rs.EOF)
            {
                if (Convert.ToString(rs.Fields["TABLE_TYPE"].Value) != "VIEW")
                    mItems.Add(new Table { Name = Convert.ToString(rs.Fields["TABLE_NAME"].Value), Type = Convert.ToString(rs.Fields["TABLE_TYPE"].Value), mCat = cat, mCreated = true });
                rs.MoveNext();
            }
        }

        public int Count => mItems.Count;

        public Table this[object Item] => Item is string n
            ? mItems.Find(t => string.Equals(t.Name, n, StringComparison.OrdinalIgnoreCase)) ?? throw new COMException("Item cannot be found in the collection corresponding to the requested name or ordinal.", 3265)
            : mItems[Convert.ToInt32(Item)];

        public void Append(object Item)
        {
            var t = Item as Table ?? new Table { Name = Convert.ToString(Item) };
            t.mCat = mCat;
            if (t.Columns.Count > 0) t.Create();
            mItems.Add(t);
        }

        public void Delete(object Item)
        {
            var t = this[Item];
            mCat.Exec("DROP TABLE [" + t.Name + "]");
            mItems.Remove(t);
        }

        public void Refresh() { }
        public IEnumerator GetEnumerator() => mItems.GetEnumerator();
    }

    [ProgId("ADOX.Table")]
    public class Table
    {
        internal Catalog mCat;
        internal bool mCreated;
        private Columns mColumns;

        public string Name { get; set; } = "";
        public string Type { get; internal set; } = "TABLE";
        public Columns Columns => mColumns ?? (mColumns = new Columns(this));
        public Indexes Indexes => new Indexes(this);

        internal bool Created => mCreated;

        // A table appended before it has columns is made with its first column (the database
        // takes no table without one).
        internal void Create()
        {
            mCat.Exec("CREATE TABLE [" + Name + "] (" + string.Join(", ", Columns.Cast<Column>().Select(c => c.Definition())) + ")");
            mCreated = true;
        }

        internal void Added(Column c)
        {
            if (mCat == null) return;
            if (!mCreated) Create();
            else mCat.Exec("ALTER TABLE [" + Name + "] ADD COLUMN " + c.Definition());
        }
    }

    public class Columns : IEnumerable
    {
        private readonly Table mTable;
        private readonly List<Column> mItems = new List<Column>();

        internal Columns(Table t)
        {
            mTable = t;
            if (t.Created)
            {
                var rs = t.mCat.Conn.OpenSchema(ADODB.SchemaEnum.adSchemaColumns, new object[] { null, null, t.Name, null });
                while (!rs.EOF)
                {
                    mItems.Add(new Column
                    {
                        Name = Convert.ToString(rs.Fields["COLUMN_NAME"].Value),
                        Type = (DataTypeEnum)Convert.ToInt32(rs.Fields["DATA_TYPE"].Value),
                        DefinedSize = Convert.ToInt32(rs.Fields["CHARACTER_MAXIMUM_LENGTH"].Value),
                        Precision = Convert.ToInt32(rs.Fields["NUMERIC_PRECISION"].Value),
                        NumericScale = Convert.ToByte(rs.Fields["NUMERIC_SCALE"].Value),
                        Attributes = Convert.ToBoolean(rs.Fields["IS_NULLABLE"].Value) ? ColumnAttributesEnum.adColNullable : 0,
                    });
                    rs.MoveNext();
                }
            }
        }

        public int Count => mItems.Count;

        public Column this[object Item] => Item is string n
            ? mItems.Find(c => string.Equals(c.Name, n, StringComparison.OrdinalIgnoreCase)) ?? throw new COMException("Item cannot be found in the collection corresponding to the requested name or ordinal.", 3265)
            : mItems[Convert.ToInt32(Item)];

        public void Append(object Item, DataTypeEnum Type = DataTypeEnum.adVarWChar, int DefinedSize = 0)
        {
            var c = Item as Column ?? new Column { Name = Convert.ToString(Item), Type = Type, DefinedSize = DefinedSize };
            mItems.Add(c);
            try { mTable.Added(c); }
            catch { mItems.Remove(c); throw; }
        }

        public void Refresh() { }
        public IEnumerator GetEnumerator() => mItems.GetEnumerator();
    }

    [ProgId("ADOX.Column")]
    public class Column
    {
        public string Name { get; set; } = "";
        public DataTypeEnum Type { get; set; } = DataTypeEnum.adVarWChar;
        public int DefinedSize { get; set; }
        public ColumnAttributesEnum Attributes { get; set; }
        public int Precision { get; set; }
        public byte NumericScale { get; set; }

        internal string Definition()
        {
            string t;
            switch (Type)
            {
                case DataTypeEnum.adSmallInt: case DataTypeEnum.adTinyInt: case DataTypeEnum.adUnsignedTinyInt: t = "SMALLINT"; break;
                case DataTypeEnum.adInteger: t = "INTEGER"; break;
                case DataTypeEnum.adBigInt: t = "BIGINT"; break;
                case DataTypeEnum.adSingle: t = "REAL"; break;
                case DataTypeEnum.adDouble: t = "FLOAT"; break;
                case DataTypeEnum.adCurrency: t = "DECIMAL(19,4)"; break;
                case DataTypeEnum.adNumeric: t = "DECIMAL(" + (Precision > 0 ? Precision : 18) + "," + NumericScale + ")"; break;
                case DataTypeEnum.adDate: case DataTypeEnum.adDBTimeStamp: t = "DATETIME"; break;
                case DataTypeEnum.adBoolean: t = "BIT"; break;
                case DataTypeEnum.adGUID: t = "VARCHAR(38)"; break;
                case DataTypeEnum.adLongVarChar: case DataTypeEnum.adLongVarWChar: t = "TEXT"; break;
                case DataTypeEnum.adBinary: case DataTypeEnum.adVarBinary: case DataTypeEnum.adLongVarBinary: t = "BLOB"; break;
                default: t = "VARCHAR(" + (DefinedSize > 0 ? DefinedSize : 255) + ")"; break;
            }
            return "[" + Name + "] " + t + ((Attributes & ColumnAttributesEnum.adColNullable) != 0 ? " NULL" : " NOT NULL");
        }
    }

    public class Index
    {
        public string Name { get; set; } = "";
        public bool PrimaryKey { get; set; }
        public bool Unique { get; set; }
        public bool Clustered { get; set; }
        public AllowNullsEnum IndexNulls { get; set; }
        public Columns Columns { get; internal set; }
    }

    public enum AllowNullsEnum { adIndexNullsAllow = 0, adIndexNullsDisallow = 1, adIndexNullsIgnore = 2, adIndexNullsIgnoreAny = 4 }

    public class Indexes : IEnumerable
    {
        private readonly List<Index> mItems = new List<Index>();

        internal Indexes(Table t)
        {
            if (!t.Created) return;
            var rs = t.mCat.Conn.OpenSchema(ADODB.SchemaEnum.adSchemaIndexes, new object[] { null, null, null, null, t.Name });
            Index ix = null;
            while (!rs.EOF)
            {
                string name = Convert.ToString(rs.Fields["INDEX_NAME"].Value);
                if (ix == null || ix.Name != name)
                {
                    ix = new Index { Name = name, PrimaryKey = Convert.ToBoolean(rs.Fields["PRIMARY_KEY"].Value), Unique = Convert.ToBoolean(rs.Fields["UNIQUE"].Value), Columns = new Columns(new Table()) };
                    mItems.Add(ix);
                }
                ix.Columns.Append(new Column { Name = Convert.ToString(rs.Fields["COLUMN_NAME"].Value) });
                rs.MoveNext();
            }
        }

        public int Count => mItems.Count;
        public Index this[object Item] => Item is string n ? mItems.Find(i => i.Name == n) : mItems[Convert.ToInt32(Item)];
        public IEnumerator GetEnumerator() => mItems.GetEnumerator();
    }

    public class View
    {
        public string Name { get; internal set; } = "";
    }

    public class Views : IEnumerable
    {
        private readonly List<View> mItems = new List<View>();

        internal Views(Catalog cat)
        {
            var rs = cat.Conn.OpenSchema(ADODB.SchemaEnum.adSchemaViews);
            while (!rs.EOF) { mItems.Add(new View { Name = Convert.ToString(rs.Fields["TABLE_NAME"].Value) }); rs.MoveNext(); }
        }

        public int Count => mItems.Count;
        public View this[object Item] => Item is string n ? mItems.Find(v => string.Equals(v.Name, n, StringComparison.OrdinalIgnoreCase)) : mItems[Convert.ToInt32(Item)];
        public IEnumerator GetEnumerator() => mItems.GetEnumerator();
    }
}

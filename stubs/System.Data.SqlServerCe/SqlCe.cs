// Stands in for SQL Server Compact (System.Data.SqlServerCe): the engine that makes a database file,
// and the connection, command and data adapter over it. The file is a SQLite database, reached
// through Mono's Mono.Data.Sqlite provider; the compact engine's INFORMATION_SCHEMA.TABLES view is
// answered from SQLite's catalogue.
using System.Data.Common;
using System.Text.RegularExpressions;

namespace System.Data.SqlServerCe
{
    internal static class Sqlite
    {
        private static DbProviderFactory mFactory;

        internal static DbProviderFactory Factory
        {
            get
            {
                if (mFactory == null)
                {
                    Type t = Type.GetType("Mono.Data.Sqlite.SqliteFactory, Mono.Data.Sqlite, Version=4.0.0.0, Culture=neutral, PublicKeyToken=0738eb9f132ed756", true);
                    mFactory = (DbProviderFactory)t.GetField("Instance").GetValue(null);
                }
                return mFactory;
            }
        }

        // "Data Source=<file>;SSCE:...": the file is kept, the compact engine's own settings go.
        internal static string ToSqlite(string connectionString)
        {
            var b = new DbConnectionStringBuilder { ConnectionString = connectionString };
            return "Data Source=" + b["Data Source"] + ";Version=3";
        }

        private static readonly Regex InfoSchemaTables = new Regex(@"information_schema\.tables", RegexOptions.IgnoreCase);

        internal static string ToSqliteSql(string sql)
        {
            return sql == null ? null : InfoSchemaTables.Replace(sql,
                "(select name as TABLE_NAME, case type when 'view' then 'VIEW' else 'TABLE' end as TABLE_TYPE from sqlite_master where type in ('table','view'))");
        }
    }

    public class SqlCeEngine : IDisposable
    {
        public SqlCeEngine(string connectionString) { LocalConnectionString = connectionString; }

        public string LocalConnectionString { get; set; }

        public void CreateDatabase()
        {
            string file = (string)new DbConnectionStringBuilder { ConnectionString = LocalConnectionString }["Data Source"];
            if (IO.File.Exists(file)) throw new SqlCeException("The database file already exists. " + file);
            using (var c = new SqlCeConnection(LocalConnectionString)) { c.Open(); }
        }

        public void Dispose() { }
    }

    public class SqlCeException : DbException
    {
        public SqlCeException(string message) : base(message) { }
    }

    public class SqlCeConnection : DbConnection
    {
        internal readonly DbConnection Inner = Sqlite.Factory.CreateConnection();
        private string mConnectionString = "";

        public SqlCeConnection() { }
        public SqlCeConnection(string connectionString) { ConnectionString = connectionString; }

        public override string ConnectionString
        {
            get { return mConnectionString; }
            set { mConnectionString = value ?? ""; Inner.ConnectionString = mConnectionString == "" ? "" : Sqlite.ToSqlite(mConnectionString); }
        }
        public override string Database => Inner.Database;
        public override string DataSource => Inner.DataSource;
        public override string ServerVersion => Inner.ServerVersion;
        public override ConnectionState State => Inner.State;
        public override void ChangeDatabase(string databaseName) => Inner.ChangeDatabase(databaseName);
        public override void Open() => Inner.Open();
        public override void Close() => Inner.Close();
        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel) => Inner.BeginTransaction(isolationLevel);
        protected override DbCommand CreateDbCommand() => new SqlCeCommand { Connection = this };
        protected override void Dispose(bool disposing) { if (disposing) Inner.Dispose(); base.Dispose(disposing); }
    }

    public class SqlCeCommand : DbCommand
    {
        internal readonly DbCommand Inner = Sqlite.Factory.CreateCommand();
        private SqlCeConnection mConnection;
        private string mCommandText;

        public SqlCeCommand() { }
        public SqlCeCommand(string commandText, SqlCeConnection connection) { CommandText = commandText; Connection = connection; }

        public override string CommandText
        {
            get { return mCommandText; }
            set { mCommandText = value; Inner.CommandText = Sqlite.ToSqliteSql(value); }
        }
        public override int CommandTimeout { get => Inner.CommandTimeout; set => Inner.CommandTimeout = value; }
        public override CommandType CommandType { get => Inner.CommandType; set => Inner.CommandType = value; }
        public override bool DesignTimeVisible { get; set; }
        public override UpdateRowSource UpdatedRowSource { get => Inner.UpdatedRowSource; set => Inner.UpdatedRowSource = value; }
        protected override DbConnection DbConnection
        {
            get { return mConnection; }
            set { mConnection = (SqlCeConnection)value; Inner.Connection = mConnection?.Inner; }
        }
        protected override DbParameterCollection DbParameterCollection => Inner.Parameters;
        protected override DbTransaction DbTransaction { get => Inner.Transaction; set => Inner.Transaction = value; }
        public override void Cancel() => Inner.Cancel();
        public override int ExecuteNonQuery() => Inner.ExecuteNonQuery();
        public override object ExecuteScalar() => Inner.ExecuteScalar();
        public override void Prepare() => Inner.Prepare();
        protected override DbParameter CreateDbParameter() => Inner.CreateParameter();
        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior) => Inner.ExecuteReader(behavior);
        protected override void Dispose(bool disposing) { if (disposing) Inner.Dispose(); base.Dispose(disposing); }
    }

    public class SqlCeDataAdapter : DbDataAdapter
    {
        public SqlCeDataAdapter(SqlCeCommand selectCommand) { SelectCommand = selectCommand; }
    }
}

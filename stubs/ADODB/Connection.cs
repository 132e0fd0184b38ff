// Stands in for the ADO Connection (ADODB.Connection, Microsoft ActiveX Data Objects): it opens the
// ODBC connection its connection string names through System.Data.Odbc, executes, runs
// transactions, keeps the provider's errors and reads the catalogue for OpenSchema.
using System;
using System.Collections;
using System.Data;
using System.Data.Odbc;
using System.Runtime.InteropServices;

namespace ADODB
{
    public delegate void ConnectionEvents_WillConnectEventHandler(ref string ConnectionString, ref string UserID, ref string Password, ref int Options, ref EventStatusEnum adStatus, Connection pConnection);
    public delegate void ConnectionEvents_ConnectCompleteEventHandler(Error pError, ref EventStatusEnum adStatus, Connection pConnection);
    public delegate void ConnectionEvents_ExecuteCompleteEventHandler(int RecordsAffected, Error pError, ref EventStatusEnum adStatus, Command pCommand, Recordset pRecordset, Connection pConnection);

    [ProgId("ADODB.Connection")]
    public class Connection
    {
        internal OdbcConnection Odbc;
        internal OdbcTransaction Transaction;
        private int mTransLevel;

        public event ConnectionEvents_WillConnectEventHandler WillConnect;
        public event ConnectionEvents_ConnectCompleteEventHandler ConnectComplete;
        public event ConnectionEvents_ExecuteCompleteEventHandler ExecuteComplete;

        public string ConnectionString { get; set; } = "";
        public int ConnectionTimeout { get; set; } = 15;
        public int CommandTimeout { get; set; } = 30;
        public CursorLocationEnum CursorLocation { get; set; } = CursorLocationEnum.adUseServer;
        public IsolationLevelEnum IsolationLevel { get; set; } = IsolationLevelEnum.adXactReadCommitted;
        public ConnectModeEnum Mode { get; set; }
        public int Attributes { get; set; }
        public string Provider { get; set; } = "MSDASQL";
        public string DefaultDatabase { get; set; } = "";
        public string Version => "2.8";
        public Errors Errors { get; } = new Errors();
        public Properties Properties { get; } = new Properties();

        public int State => Odbc != null && Odbc.State == System.Data.ConnectionState.Open ? (int)ObjectStateEnum.adStateOpen : (int)ObjectStateEnum.adStateClosed;

        public void Open(string ConnectionString = "", string UserID = "", string Password = "", int Options = -1)
        {
            if (!string.IsNullOrEmpty(ConnectionString)) this.ConnectionString = ConnectionString;
            string cs = this.ConnectionString ?? "", uid = UserID ?? "", pwd = Password ?? "";
            var status = EventStatusEnum.adStatusOK;
            WillConnect?.Invoke(ref cs, ref uid, ref pwd, ref Options, ref status, this);
            Errors.Clear();
            Error err = null;
            try
            {
                Odbc = new OdbcConnection(ToOdbc(cs, uid, pwd)) { ConnectionTimeout = ConnectionTimeout };
                Odbc.Open();
                bool sqlite = Odbc.Driver.IndexOf("sqlite", StringComparison.OrdinalIgnoreCase) >= 0;
                Properties["DBMS Name"].Value = sqlite ? "SQLite" : Odbc.Driver;
                Properties["DBMS Version"].Value = Odbc.ServerVersion;
                // The DSN comes from the connection string: Mono's OdbcConnection.DataSource overruns
                // its buffer on a long name, and the SQLite driver answers with the file's path.
                var keys = new OdbcConnectionStringBuilder(Odbc.ConnectionString);
                Properties["Data Source Name"].Value = keys.ContainsKey("DSN") ? keys["DSN"] : "";
                DefaultDatabase = Odbc.Database;
            }
            catch (Exception ex)
            {
                Odbc = null;
                err = Fail(ex);
            }
            status = err == null ? EventStatusEnum.adStatusOK : EventStatusEnum.adStatusErrorsOccurred;
            ConnectComplete?.Invoke(err, ref status, this);
            if (err != null) throw Raise(err);
        }

        public void Close()
        {
            if (Odbc == null) throw Raise(new Error(3704, "Operation is not allowed when the object is closed."));
            Transaction = null; mTransLevel = 0;
            Odbc.Close(); Odbc = null;
        }

        public Recordset Execute(string CommandText, [Optional] ref object RecordsAffected, int Options = -1)
        {
            var rs = new Recordset();
            int n = rs.Load(this, CommandText, Options != -1 && (Options & (int)CommandTypeEnum.adCmdStoredProc) != 0 ? CommandTypeEnum.adCmdStoredProc : CommandTypeEnum.adCmdText, null);
            RecordsAffected = n;
            return rs;
        }

        public int BeginTrans()
        {
            CheckOpen();
            // The Jet provider nests transactions (BeginTrans returns the level); SQLite does it with savepoints.
            if (Transaction != null && IsSqlite) { Savepoint("SAVEPOINT", mTransLevel + 1); return ++mTransLevel; }
            if (Transaction != null) throw Raise(new Error(-2147168237, "Only one transaction can be active on this session."));
            Transaction = Odbc.BeginTransaction(ToIsolation(IsolationLevel));
            return ++mTransLevel;
        }

        public void CommitTrans() { EndTrans(true); }
        public void RollbackTrans() { EndTrans(false); }

        private void EndTrans(bool commit)
        {
            CheckOpen();
            if (Transaction == null) throw Raise(new Error(-2147168242, "No transaction is active."));
            if (mTransLevel > 1)
            {
                if (!commit) Savepoint("ROLLBACK TO SAVEPOINT", mTransLevel);
                Savepoint("RELEASE SAVEPOINT", mTransLevel--);
                return;
            }
            try { if (commit) Transaction.Commit(); else Transaction.Rollback(); }
            finally { Transaction = null; mTransLevel--; }
        }

        private void Savepoint(string verb, int level)
        {
            using (var cmd = NewCommand(verb + " ado_level_" + level)) cmd.ExecuteNonQuery();
        }

        public void Cancel() { }

        internal void FireExecuteComplete(int affected, Error err, ref EventStatusEnum status, Command cmd, Recordset rs)
        {
            ExecuteComplete?.Invoke(affected, err, ref status, cmd, rs, this);
        }

        public Recordset OpenSchema(SchemaEnum Schema, object Restrictions = null, object SchemaID = null)
        {
            CheckOpen();
            return Catalogue.OpenSchema(this, Schema, Restrictions as object[] ?? (Restrictions as Array)?.Cast());
        }

        internal bool IsSqlite => Odbc != null && Odbc.Driver.IndexOf("sqlite", StringComparison.OrdinalIgnoreCase) >= 0;

        internal OdbcCommand NewCommand(string sql)
        {
            CheckOpen();
            var cmd = Odbc.CreateCommand();
            cmd.CommandText = IsSqlite ? ToSqlite(sql) : sql;
            cmd.Transaction = Transaction;
            if (CommandTimeout > 0) cmd.CommandTimeout = CommandTimeout;
            return cmd;
        }

        // SQLite has no "SELECT TOP n": the same rows come from "LIMIT n" at the end.
        private static readonly System.Text.RegularExpressions.Regex sTop = new System.Text.RegularExpressions.Regex(
            @"^(\s*SELECT\s+(?:DISTINCT\s+)?)TOP\s+(\d+)\s+(.*?)\s*;?\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase | System.Text.RegularExpressions.RegexOptions.Singleline);

        internal static string ToSqlite(string sql)
        {
            var m = sTop.Match(sql);
            return m.Success ? m.Groups[1].Value + m.Groups[3].Value + " LIMIT " + m.Groups[2].Value : sql;
        }

        internal void CheckOpen()
        {
            if (State != (int)ObjectStateEnum.adStateOpen) throw Raise(new Error(3704, "Operation is not allowed when the object is closed."));
        }

        // Keeps the provider's errors in Errors, as ADO does, and gives the first back.
        internal Error Fail(Exception ex)
        {
            Errors.Clear();
            if (ex is OdbcException oe && oe.Errors.Count > 0)
                foreach (OdbcError e in oe.Errors) Errors.Add(new Error(-2147467259, e.Message, e.Source, e.NativeError, e.SQLState));
            else if (ex is COMException ce) Errors.Add(new Error(ce.ErrorCode, ce.Message));
            else Errors.Add(new Error(-2147467259, ex.Message, ex.Source));
            return Errors[0];
        }

        internal static COMException Raise(Error e) => new COMException(e.Description, e.Number);

        // The ODBC part of an ADO connection string: the OLE DB provider key goes, MSDASQL's
        // "Data Source" names a DSN, and a user and password given to Open are added. The SQL
        // Server Compact provider's file is a SQLite file here (the SqlServerCe stand-in): it is
        // opened through the SQLite driver under the full path that stand-in opens, and the compact
        // engine's "SSCE:" settings go.
        internal static string ToOdbc(string cs, string uid, string pwd)
        {
            var b = new OdbcConnectionStringBuilder();
            bool msdasql = true, sqlce = false;
            foreach (string part in cs.Split(';'))
            {
                int eq = part.IndexOf('=');
                if (eq < 0) continue;
                string key = part.Substring(0, eq).Trim(), val = part.Substring(eq + 1).Trim();
                if (key.Equals("Provider", StringComparison.OrdinalIgnoreCase))
                {
                    msdasql = val.StartsWith("MSDASQL", StringComparison.OrdinalIgnoreCase);
                    sqlce = val.StartsWith("Microsoft.SQLSERVER.CE.OLEDB", StringComparison.OrdinalIgnoreCase);
                    if (sqlce) b["Driver"] = "SQLite3";
                    continue;
                }
                if (sqlce && key.StartsWith("SSCE:", StringComparison.OrdinalIgnoreCase)) continue;
                if (sqlce && key.Equals("Data Source", StringComparison.OrdinalIgnoreCase)) { key = "Database"; val = System.IO.Path.GetFullPath(val); }
                if (key.Equals("Extended Properties", StringComparison.OrdinalIgnoreCase)) { return ToOdbc(val.Trim('"', '\''), uid, pwd); }
                if (key.Equals("Data Source", StringComparison.OrdinalIgnoreCase) && msdasql) key = "DSN";
                if (key.Equals("User ID", StringComparison.OrdinalIgnoreCase)) key = "UID";
                if (key.Equals("Password", StringComparison.OrdinalIgnoreCase)) key = "PWD";
                if (key.Equals("Persist Security Info", StringComparison.OrdinalIgnoreCase)) continue;
                b[key] = val;
            }
            if (!string.IsNullOrEmpty(uid)) b["UID"] = uid;
            if (!string.IsNullOrEmpty(pwd)) b["PWD"] = pwd;
            return b.ConnectionString;
        }

        private static System.Data.IsolationLevel ToIsolation(IsolationLevelEnum l)
        {
            switch (l)
            {
                case IsolationLevelEnum.adXactReadUncommitted: return System.Data.IsolationLevel.ReadUncommitted;
                case IsolationLevelEnum.adXactRepeatableRead: return System.Data.IsolationLevel.RepeatableRead;
                case IsolationLevelEnum.adXactSerializable: return System.Data.IsolationLevel.Serializable;
                default: return System.Data.IsolationLevel.ReadCommitted;
            }
        }
    }

    internal static class ArrayExt
    {
        internal static object[] Cast(this Array a)
        {
            var r = new object[a.Length]; int i = 0;
            foreach (object o in a) r[i++] = o;
            return r;
        }
    }

    public class Error
    {
        public Error(int number, string description, string source = "Microsoft OLE DB Provider for ODBC Drivers", int nativeError = 0, string sqlState = "")
        { Number = number; Description = description; Source = source; NativeError = nativeError; SQLState = sqlState; }
        public int Number { get; }
        public string Description { get; }
        public string Source { get; }
        public int NativeError { get; }
        public string SQLState { get; }
        public string HelpFile => "";
        public int HelpContext => 0;
    }

    public class Errors : IEnumerable
    {
        private readonly ArrayList mItems = new ArrayList();
        public int Count => mItems.Count;
        public Error this[object Index] => (Error)mItems[Convert.ToInt32(Index)];
        public void Clear() => mItems.Clear();
        public void Refresh() { }
        internal void Add(Error e) => mItems.Add(e);
        public IEnumerator GetEnumerator() => mItems.GetEnumerator();
    }

    public class Property
    {
        public Property(string name) { Name = name; }
        public string Name { get; }
        public object Value { get; set; }
        public int Attributes { get; set; }
    }

    // Dynamic properties: a name that is read or set is kept, as a provider-specific property would be.
    public class Properties : IEnumerable
    {
        private readonly System.Collections.Specialized.OrderedDictionary mItems = new System.Collections.Specialized.OrderedDictionary(StringComparer.OrdinalIgnoreCase);
        public int Count => mItems.Count;
        public Property this[object Index]
        {
            get
            {
                if (!(Index is string name)) return (Property)mItems[Convert.ToInt32(Index)];
                if (!mItems.Contains(name)) mItems[name] = new Property(name);
                return (Property)mItems[name];
            }
        }
        public void Refresh() { }
        public IEnumerator GetEnumerator() => mItems.Values.GetEnumerator();
    }
}

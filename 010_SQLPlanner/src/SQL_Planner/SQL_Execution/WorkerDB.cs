/*
 * Creates a disposable worker database file in a per-user temp folder, loads DataTables into it as
 * tables, and reads query results back as DataTables or as disconnected ADODB recordsets. The
 * constructor picks the engine and creates the file. For "SQLCE" it also opens one connection in
 * _conn, which every DbCommand-based method then shares. Table loading builds CREATE TABLE text
 * from column types through GetFieldSQLDefinition, inserts the rows, and only then adds one index
 * per column. Tables wider than 200 columns are split into numbered part tables first. Delete
 * closes the connection and removes the file.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Windows.Forms;
using System.Data.OleDb;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using System.Data.Odbc;
using System.Data.Common;
using System.Data.SqlServerCe;
using FENVELIN;

namespace SQL_Planner.SQL_Execution
{
    /// <summary>
    /// One instance owns one worker file and, for SQLCE, one open connection for its whole life.
    /// Construct it with an engine type, load tables, query them, then call Delete so the file does
    /// not linger until the age-based cleanup removes it.
    /// </summary>
    class WorkerDB
    {
        /// <summary>
        /// Connection string for the ODBC and ADODB paths. For ACCESS it is an ODBC driver string.
        /// For SQLCE it is the OLE DB provider form of the same file. It is set only by the create
        /// methods.
        /// </summary>
        string _workerADODBConnStr;
        /// <summary>
        /// Besides the two values listed, "SQLITE" is also accepted: creation skips it and Delete
        /// treats it specially.
        /// </summary>
        string _dbType; // "SQLCE" or "ACCESS"
        /// <summary>
        /// Full path of the created .mdb or .sdf file. Delete removes this path.
        /// </summary>
        string _workerDBFile;
        /// <summary>
        /// Set and opened only in the SQLCE branch of creation. All DbCommand-based methods
        /// (queries, ExecuteNonQuery, table loading) run their commands on it.
        /// </summary>
        DbConnection _conn; // for sqlce

        /// <summary>
        /// When true, the table-loading methods drive ProgressForm, so ProgressForm must be
        /// assigned before any load runs.
        /// </summary>
        internal bool Interactive { get; set; }
        /// <summary>
        /// Used only when Interactive is true: ShowCancel before inserting, ShowProgress and
        /// Cancelled once per row, then HideProgress and HideCancel at the end.
        /// </summary>
        internal Evdavia.UNISQL.GUI.fmProgress ProgressForm { get; set; }

        /// <summary>
        /// Returns the engine string given to the constructor, unchanged.
        /// </summary>
        internal string DBType
        {
            get
            {
                return _dbType;
            }
        }

        /// <summary>
        /// The database is created before the constructor returns, so any creation error reaches
        /// the caller of new. "SQLCE" creates and opens a file, "ACCESS" creates a file but opens
        /// no connection, "SQLITE" creates nothing, and any other value throws.
        /// </summary>
        public WorkerDB(string dbType)
        {
            _dbType = dbType;
            CreateWorkerDB();
        }

        /// <summary>
        /// Ends the worker's life: it closes the shared connection and removes the file. After this
        /// the instance cannot be used again, because nothing reopens _conn.
        /// </summary>
        public void Delete()
        {
            // The SQLITE branch returns straight after Close, without the try and without touching
            // any file.
            if (_dbType == "SQLITE")
            {
                _conn.Close();
                return;
            }

            // Errors from Close are swallowed so the file deletion below is still attempted. If
            // the file is still held open, File.Delete throws an IOException to the caller.
            try
            {
                _conn.Close();
            }
            catch
            {

            }

            // The existence check keeps a repeated Delete call from throwing for a file that is
            // already gone.
            if (System.IO.File.Exists(_workerDBFile))
            {
                System.IO.File.Delete(_workerDBFile);
            }
        }

        /// <summary>
        /// Gets the user’s local application data path
        /// </summary>
        /// <returns></returns>
        private string GetTempFilePath()
        {
            // Plain concatenation with a leading backslash and no trailing separator, so callers
            // append "\name" themselves.
            return Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) +
                   @"\Evdavia (Pty) Ltd\TempFiles";
        }

        /// <summary>
        /// Deletes any worker dbs in the Temp directory in Evdavia folder
        /// </summary>
        void DeleteAnyOldDBAndTempFiles()
        {
            // If the folder does not exist yet, GetFiles throws. Both callers wrap this method in
            // an empty catch and create the folder afterwards, so on a first run cleanup is simply
            // skipped.
            System.IO.DirectoryInfo di = new System.IO.DirectoryInfo(GetTempFilePath());
            foreach (System.IO.FileInfo fi in di.GetFiles())
            {
                // Because && binds tighter than ||, this matches any ".tmp" file, or a name that
                // both starts with "alcworker_" and ends with ".sdf".
                if (fi.Name.EndsWith(".tmp") || fi.Name.StartsWith("alcworker_") && fi.Name.EndsWith(".sdf"))
                {
                    // Age is measured from CreationTime. A file made 3.5 hours ago is kept and one
                    // made 4 hours ago is removed, so recent worker files, including ones other
                    // running instances may still be using, stay in place.
                    if ((DateTime.Now - fi.CreationTime).TotalHours >= 4)
                    {
                        try
                        {
                            // A file that cannot be deleted, for example because it is open, is
                            // skipped, and the loop moves on to the next one.
                            fi.Delete();
                        }
                        catch
                        {
                            // probably in use 
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Creation always goes through the ADO.NET SQLCE route. The OLE DB variant below is not
        /// chosen here.
        /// </summary>
        private void CreateWorkerDB()
        {
            CreateWorkerDB_SQLCEWAY();
        }

        // This version uses the new SQLCE provider
        private void CreateWorkerDB_SQLCEWAY()
        {
            // Cleanup of old files is best effort: any failure, including a missing folder, must
            // not stop a new worker from being created.
            try
            {
                DeleteAnyOldDBAndTempFiles();
            }
            catch
            { }

            string currentPath = new System.IO.FileInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).Directory.FullName;
            // The same folder holds both the worker file and, for SQLCE, the engine's temp files
            // named in the connection string.
            string tempFilePath = GetTempFilePath();

            // does directory exist, if not create
            if (!System.IO.Directory.Exists(tempFilePath))
            {
                // The folder must exist before the engine is asked to create a file inside it.
                System.IO.Directory.CreateDirectory(tempFilePath);
            }


            // The Access path creates the .mdb file but leaves _conn unset. Work on it goes
            // through the ODBC string built below.
            if (_dbType == "ACCESS")
            {
                Type objClassType;
                // The ADOX catalog is reached late-bound by ProgID. If the ProgID is not
                // registered this returns null and the next line throws.
                objClassType = Type.GetTypeFromProgID("ADOX.Catalog");
                //instance of ADOX.
                object objADOX;
                objADOX = Activator.CreateInstance(objClassType);

                // NB: At this time we are using ADOX but we can also use managed providers if available

                string workerDBFile = tempFilePath + @"\alcworker_" + DateTime.Now.Ticks.ToString() + ".mdb";
                // DateTime.Now.Ticks makes the name differ between workers created at different
                // moments, for example "alcworker_" followed by an 18-digit tick count.
                _workerDBFile = workerDBFile;
                string JetCreateConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + workerDBFile + ";Jet OLEDB:Database Password=";
                object[] objParam = { JetCreateConnectionString };
                // Calls ADOX Catalog.Create with the Jet connection string, which writes an empty
                // .mdb file at workerDBFile.
                objClassType.InvokeMember("Create", System.Reflection.BindingFlags.InvokeMethod, null, objADOX, objParam);

                // ODBC form of the same file, used later by CreateTablesFromDataTable and by the
                // ADODB connection in ExecuteADODBQuery.
                _workerADODBConnStr = "Driver={Microsoft Access Driver (*.mdb)};Dbq=" + workerDBFile + ";Uid=;Pwd=;";
            }
            else if (_dbType == "SQLCE")
            {
                try
                {
                    // Same tick-based naming as the Access path, with the .sdf extension that the
                    // cleanup above recognises.
                    string workerDBFile = tempFilePath + @"\alcworker_" + DateTime.Now.Ticks.ToString() + ".sdf";
                    _workerDBFile = workerDBFile;
                    // The OLE DB provider form of the connection is kept for ADODB use. It carries
                    // the same SSCE size, shrink and temp-directory settings as the ADO.NET string
                    // below, so both open the same file under the same limits.
                    string JetCreateConnectionString = string.Format("Provider={0};Data Source={1};SSCE:Temp File Max Size=4050;SSCE:Max Database Size=4050;SSCE:Autoshrink Threshold=100;SSCE:Temp File Directory={2};", "Microsoft.SQLSERVER.CE.OLEDB.3.5", workerDBFile, tempFilePath);
                    _workerADODBConnStr = JetCreateConnectionString;

                    // New method using ADO.NET classes for SQLCE

                    string connect =
       "Data Source=" + workerDBFile + ";SSCE:Temp File Max Size=4050;SSCE:Max Database Size=4050;SSCE:Autoshrink Threshold=100;SSCE:Temp File Directory=" + tempFilePath + ";";

                    // SqlCeEngine.CreateDatabase writes the new .sdf file. It fails if a file
                    // already exists at that path.
                    SqlCeEngine sqlCeEngine = new SqlCeEngine(connect);
                    sqlCeEngine.CreateDatabase();

                    // This connection is opened once and stays open until Delete, and every later
                    // DbCommand on this worker uses it.
                    _conn = new SqlCeConnection();
                    _conn.ConnectionString = connect;

                    // Open the connection.
                    _conn.Open();

                }
                catch (Exception ex)
                {
                    // Any creation failure is rethrown as a plain Exception whose message carries
                    // the original text. The original exception object is not attached.
                    string s = "Failed to create SQL Compact Edition database\r\n\r\nError: " + ex.Message;
                    // Failures raised through reflection arrive wrapped in a
                    // TargetInvocationException, so the inner message, which names the real cause,
                    // is appended too.
                    if (ex is System.Reflection.TargetInvocationException)
                    {
                        s += "\r\n\r\n" + ex.InnerException.Message;
                    }
                    throw new Exception(s);
                }
            }
            else if (_dbType != "SQLITE")
            {
                // Reached for any engine string other than ACCESS, SQLCE and SQLITE.
                throw new Exception("Unknown worker db type specified");
            }

        }

        // This version uses the old SQLCE provider
        private void CreateWorkerDB_OLEDBWAY()
        {
            // Follows the same steps as CreateWorkerDB_SQLCEWAY, except that the SQLCE file is
            // created through ADOX with the OLE DB provider string and opened as an
            // OleDbConnection. That connection type is what GetWorkerDataTable_OLEDBWAY casts its
            // command to.
            try
            {
                DeleteAnyOldDBAndTempFiles();
            }
            catch
            { }
            
            string currentPath = new System.IO.FileInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).Directory.FullName;
            string tempFilePath = GetTempFilePath();

            // does directory exist, if not create
            if (!System.IO.Directory.Exists(tempFilePath))
            {
                System.IO.Directory.CreateDirectory(tempFilePath);
            }


            if (_dbType == "ACCESS")
            {
                Type objClassType;
                objClassType = Type.GetTypeFromProgID("ADOX.Catalog");
                //instance of ADOX.
                object objADOX;
                objADOX = Activator.CreateInstance(objClassType);

                // NB: At this time we are using ADOX but we can also use managed providers if available

                string workerDBFile = tempFilePath + @"\alcworker_" + DateTime.Now.Ticks.ToString() + ".mdb";
                _workerDBFile = workerDBFile;
                string JetCreateConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + workerDBFile + ";Jet OLEDB:Database Password=";
                object[] objParam = { JetCreateConnectionString };
                objClassType.InvokeMember("Create", System.Reflection.BindingFlags.InvokeMethod, null, objADOX, objParam);

                _workerADODBConnStr = "Driver={Microsoft Access Driver (*.mdb)};Dbq=" + workerDBFile + ";Uid=;Pwd=;";
            }
            else if (_dbType == "SQLCE")
            {
                try
                {
                    string workerDBFile = tempFilePath + @"\alcworker_" + DateTime.Now.Ticks.ToString() + ".sdf";
                    _workerDBFile = workerDBFile;
                    string JetCreateConnectionString = string.Format("Provider={0};Data Source={1};SSCE:Temp File Max Size=4050;SSCE:Max Database Size=4050;SSCE:Autoshrink Threshold=100;SSCE:Temp File Directory={2};", "Microsoft.SQLSERVER.CE.OLEDB.3.5", workerDBFile, tempFilePath);
                    _workerADODBConnStr = JetCreateConnectionString;

                    // The ADOX catalog is used here for SQLCE as well: Create receives the
                    // provider string, so the provider named in it must be registered.
                    Type objClassType;
                    objClassType = Type.GetTypeFromProgID("ADOX.Catalog");
                    //instance of ADOX
                    object objADOX;
                    objADOX = Activator.CreateInstance(objClassType);


                    // the following code will fail if the v3.5 SQLCE binaries are not installed on the user PC
                    object[] objParam = { JetCreateConnectionString };
                    objClassType.InvokeMember("Create", System.Reflection.BindingFlags.InvokeMethod, null, objADOX, objParam);

                    // An OleDbConnection on the same provider string becomes _conn, so later
                    // DbCommands created from it are OleDbCommands.
                    _conn = new System.Data.OleDb.OleDbConnection();
                    _conn.ConnectionString = JetCreateConnectionString;
                    _conn.Open();
                }
                catch (Exception ex)
                {
                    string s = "Failed to create SQL Compact Edition database\r\n\r\nError: " + ex.Message;
                    if (ex is System.Reflection.TargetInvocationException)
                    {
                        s += "\r\n\r\n" + ex.InnerException.Message;
                    }
                    throw new Exception(s);
                }
            }
            else if (_dbType != "SQLITE")
            {
                throw new Exception("Unknown worker db type specified");
            }
            
        }

        /// <summary>
        /// Writes rows into one table per distinct TableName in selectedFields, over its own ODBC
        /// connection. Precondition: selectedFields[i] describes dataTable.Columns[i], since both
        /// the CREATE and the INSERT text pair them by position. Commands run one by one with no
        /// transaction.
        /// </summary>
        public void CreateTablesFromDataTable(DataTable dataTable, List<TABLEFIELDSPECIFIER> selectedFields)
        {
            // A separate ODBC connection on _workerADODBConnStr, not the shared _conn. It is
            // disposed in the finally below even when a statement throws.
            System.Data.Odbc.OdbcConnection conn = new OdbcConnection(_workerADODBConnStr);
            try
            {
            conn.Open();

            List<string> TableNames = new List<string>();

            // Collects the table names in order of first appearance, with duplicates dropped. For
            // fields in A, B, A the list is A, B.
            foreach (TABLEFIELDSPECIFIER ts in selectedFields)
            {
                if (TableNames.IndexOf(ts.TableName) < 0)
                {
                    TableNames.Add(ts.TableName);
                }
            }


            foreach (string s in TableNames)
            {

                string tableSQL = "CREATE TABLE [" + s + "] (";
                string tableSQL_Fields = "";

                // Walks every selected field but keeps only those of the current table, so the
                // column order in each table follows the order of selectedFields.
                for (int cRec = 0; cRec < selectedFields.Count; cRec++)
                {
                    if (selectedFields[cRec].TableName != s)
                        continue;

                    // Indexing by cRec relies on the positional pairing of selectedFields and
                    // dataTable columns.
                    DataColumn col = dataTable.Columns[cRec];

                    // The separating comma is added before the type test, so each kept field
                    // contributes one comma-separated entry.
                    if (tableSQL_Fields != "")
                        tableSQL_Fields = tableSQL_Fields + ",";

                    // String, Int16/32/64, double/float and DateTime are mapped here. Bool, decimal
                    // and byte use GetFieldSQLDefinition.
                    if (col.DataType == typeof(string))
                    {
                        // Strings always get TEXT(255) here, whatever the engine, unlike
                        // GetFieldSQLDefinition, which sizes SQLCE strings from the data.
                        tableSQL_Fields = tableSQL_Fields + string.Format("[{0}] TEXT({1}) NULL", selectedFields[cRec].FieldName, 255);
                    }
                    if (col.DataType == typeof(Int16) || col.DataType == typeof(Int32) || col.DataType == typeof(Int64))
                    {
                        tableSQL_Fields = tableSQL_Fields + string.Format("[{0}] LONG NULL", selectedFields[cRec].FieldName);
                    }
                    if (col.DataType == typeof(double) || col.DataType == typeof(float))
                    {
                        tableSQL_Fields = tableSQL_Fields + string.Format("[{0}] Double NULL", selectedFields[cRec].FieldName);
                    }
                    if (col.DataType == typeof(DateTime))
                    {
                        tableSQL_Fields = tableSQL_Fields + string.Format("[{0}] Date NULL", selectedFields[cRec].FieldName);
                    }
                    // These types take GetFieldSQLDefinition's mapping. For example, bool becomes
                    // "int NULL" on every engine, and decimal becomes Double on ACCESS and
                    // numeric(18,6) elsewhere.
                    if (col.DataType == typeof(bool) || col.DataType == typeof(decimal) || col.DataType == typeof(byte))
                    {
                        tableSQL_Fields = tableSQL_Fields + GetFieldSQLDefinition(col, selectedFields[cRec].FieldName);
                    }
                }

                // Example result: "CREATE TABLE [Orders] ([Id] LONG NULL,[Name] TEXT(255) NULL)".
                tableSQL = tableSQL + tableSQL_Fields + ")";

                OdbcCommand cmdSetDatabase = conn.CreateCommand();
                cmdSetDatabase.CommandText = tableSQL;

                cmdSetDatabase.ExecuteNonQuery();
                cmdSetDatabase.Dispose();
            }
            //*************insert into table***********************
            foreach (DataRow row in dataTable.Rows)
            {
                foreach (string s in TableNames)
                {
                    string tableSQL = "INSERT INTO [" + s + "]";
                    string tableSQLvalues = "";
                    string tableSQLFields = "";

                    for (int cRec = 0; cRec < selectedFields.Count; cRec++)
                    {
                        if (selectedFields[cRec].TableName != s)
                            continue;

                        if (tableSQLFields != "")
                            tableSQLFields = tableSQLFields + ",";

                        tableSQLFields = tableSQLFields + "[" + selectedFields[cRec].FieldName + "]";

                        if (tableSQLvalues != "")
                            tableSQLvalues = tableSQLvalues + ",";

                        // Both DBNull and any kept value become SQL literals written straight into
                        // the statement text. No parameters are used.
                        if (row[cRec] == DBNull.Value)
                        {
                            tableSQLvalues = tableSQLvalues + "NULL";
                        }
                        else
                        {

                            if (dataTable.Columns[cRec].DataType == typeof(DateTime))
                            {
                                if (_dbType == "ACCESS")
                                {
                                    // Access date literals use # delimiters around the value's
                                    // month-first invariant text.
                                    tableSQLvalues = tableSQLvalues + "#" + ((DateTime)row[cRec]).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "#";
                                }
                                else
                                {
                                    DateTime dte = (DateTime)row[cRec];
                                    // Uses the invariant abbreviated month name and a 24-hour
                                    // clock, so the day and month cannot be swapped.
                                    tableSQLvalues = tableSQLvalues + "'" + dte.ToString("dd/MMM/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "'";
                                }
                            }
                            else
                            {
                                if (dataTable.Columns[cRec].DataType == typeof(string))
                                {
                                    // Quotes are doubled and NUL characters dropped, so the text
                                    // it's becomes 'it''s' inside the statement.
                                    tableSQLvalues = tableSQLvalues + "'" + row[cRec].ToString().Replace("'", "''").Replace("\0", "") + "'";
                                }
                                else
                                {
                                    // The invariant culture keeps numbers in dot-decimal form: 1.5
                                    // is written as 1.5, never 1,5, whatever the machine's
                                    // regional settings.
                                    tableSQLvalues = tableSQLvalues + System.Convert.ToString(row[cRec], System.Globalization.CultureInfo.InvariantCulture);
                                }
                            }
                        }
                    }

                    // Example: "INSERT INTO [Orders]([Id],[Name]) VALUES(7,'x')". The explicit
                    // column list makes the VALUES order independent of the table's column order.
                    tableSQL = tableSQL + "(" + tableSQLFields + ") VALUES(" + tableSQLvalues + ")";

                    OdbcCommand cmdSetDatabase = conn.CreateCommand();
                    cmdSetDatabase.CommandText = tableSQL;

                    cmdSetDatabase.ExecuteNonQuery();
                    cmdSetDatabase.Dispose();
                }
            }
            }
            finally
            {
                // Disposing also closes the ODBC connection, whether the loops finished or threw.
                conn.Dispose();
            }
        }

        /// <summary>
        /// Returns the zero-based position of tableName in queryTables. This number becomes the
        /// prefix of result column names, for example 1 for the second table giving "1_Amount".
        /// </summary>
        int GetTableIndex(string tableName, List<TABLESPECIFIER> queryTables)
        {
            for (int cit = 0; cit < queryTables.Count; cit++)
            {
                TABLESPECIFIER ts = queryTables[cit];
                // The comparison is case-insensitive through ToUpper on both sides, and the first
                // match wins if a name appears twice.
                if (ts.TableName.ToUpper() == tableName.ToUpper())
                {
                    return cit;
                }
            }
            // A field whose table is not in queryTables stops the whole table build with this
            // exception.
            throw new Exception("Couldn't find table name [" + tableName + "] (GetTableIndex)");
        }

        /// <summary>
        /// Maps one DataColumn to a "[name] TYPE NULL" clause for CREATE TABLE, choosing Access or
        /// SQLCE type names from _dbType. Every column is nullable, and any type not listed throws.
        /// </summary>
        string GetFieldSQLDefinition(DataColumn col, string nameForColumn)
        {
            #region identify appropriate type and setup (and ensure max lengths are sufficient)
            string fieldSQLDefinition = "";

            if (col.DataType == typeof(string))
            {
                // Access text is fixed at 255 characters, with no look at the data.
                if (_dbType == "ACCESS")
                {
                    fieldSQLDefinition = string.Format("[{0}] TEXT({1}) NULL", nameForColumn, 255);
                }
                else
                {
                    // For SQLCE the width is the longest value's ToString length across all rows
                    // of the column's own table. DBNull gives an empty string and so never raises
                    // the width.
                    int maxStringSize = 0;
                    foreach (DataRow r in col.Table.Rows)
                    {
                        string s = r[col.ColumnName].ToString();
                        if (!string.IsNullOrEmpty(s))
                        {
                            if (s.Length > maxStringSize)
                            {
                                maxStringSize = s.Length;
                            }
                        }
                    }

                    // A column whose values are all empty or null gets 100. For example, values
                    // "ab" and "abcde" give nvarchar(5), and only nulls give nvarchar(100).
                    if (maxStringSize == 0)
                        maxStringSize = 100;

                    fieldSQLDefinition = string.Format("[{0}] nvarchar({1}) NULL", nameForColumn, maxStringSize);
                }
            }
            else if (col.DataType == typeof(Int16))
            {
                // Every integer width (Int16, Int32, Int64 and byte) maps to LONG on Access. On
                // SQLCE each keeps its own size.
                if (_dbType == "ACCESS")
                {
                    fieldSQLDefinition = string.Format("[{0}] LONG NULL", nameForColumn);
                }
                else
                {
                    fieldSQLDefinition = string.Format("[{0}] smallint NULL", nameForColumn);
                }
            }
            else if (col.DataType == typeof(Int32))
            {
                if (_dbType == "ACCESS")
                {
                    fieldSQLDefinition = string.Format("[{0}] LONG NULL", nameForColumn);
                }
                else
                {
                    fieldSQLDefinition = string.Format("[{0}] int NULL", nameForColumn);
                }
            }
            else if (col.DataType == typeof(Int64))
            {
                if (_dbType == "ACCESS")
                {
                    fieldSQLDefinition = string.Format("[{0}] LONG NULL", nameForColumn);
                }
                else
                {
                    fieldSQLDefinition = string.Format("[{0}] bigint NULL", nameForColumn);
                }
            }
            else if (col.DataType == typeof(byte))
            {
                if (_dbType == "ACCESS")
                {
                    fieldSQLDefinition = string.Format("[{0}] LONG NULL", nameForColumn);
                }
                else
                {
                    fieldSQLDefinition = string.Format("[{0}] tinyint NULL", nameForColumn);
                }
            }
            else if (col.DataType == typeof(double) || col.DataType == typeof(float) || col.DataType == typeof(decimal))
            {
                // Decimal shares the floating-point branch. On SQLCE the fixed numeric(18,6) keeps
                // six places after the point, so a value like 1.2345678 is held as 1.234568.
                if (_dbType == "ACCESS")
                {
                    fieldSQLDefinition = string.Format("[{0}] Double NULL", nameForColumn);
                }
                else
                {
                    fieldSQLDefinition = string.Format("[{0}] numeric(18,6) NULL", nameForColumn);
                }
            }
            else if (col.DataType == typeof(DateTime))
            {
                if (_dbType == "ACCESS")
                {
                    fieldSQLDefinition = string.Format("[{0}] Date NULL", nameForColumn);
                }
                else
                {
                    fieldSQLDefinition = string.Format("[{0}] datetime NULL", nameForColumn);
                }
            }
            else if (col.DataType == typeof(bool))
            {
                // bool becomes int on both engines. The load methods write true as 1 and false as
                // 0 to match.
                fieldSQLDefinition = string.Format("[{0}] int NULL", nameForColumn);
            }
            else
            {
                // Any other type, such as a byte array or Guid, ends the table build here.
                throw new Exception("Unhandled field type " + col.DataType.ToString());
            }

            #endregion

            return fieldSQLDefinition;
        }

        /// <summary>
        /// All queries use the ADO.NET SQLCE route.
        /// </summary>
        DataTable GetWorkerDataTable(string SQL)
        {
            return GetWorkerDataTable_SQLCEWAY(SQL);
        }

        // This version uses the new provider
        DataTable GetWorkerDataTable_SQLCEWAY(string SQL)
        {
            // Runs the SQL on the shared connection and fills a new DataTable. An empty result
            // still yields the columns, which the table loaders rely on with their "where 1 =0"
            // schema query.
            DbDataAdapter idaSQLDatabase = null;
            DbCommand cmdSQL = _conn.CreateCommand();
            cmdSQL.CommandText = SQL;
            
            DataTable ret = new DataTable();

            if (_dbType == "SQLCE")
            {
                // SqlCeDataAdapter needs a SqlCeCommand. The cast holds because _conn is the
                // SqlCeConnection opened at creation.
                idaSQLDatabase = new SqlCeDataAdapter((SqlCeCommand)cmdSQL);
            }

            // With AcceptChangesDuringFill off, the filled rows stay in the Added state instead of
            // Unchanged.
            idaSQLDatabase.AcceptChangesDuringFill = false;
            idaSQLDatabase.FillLoadOption = LoadOption.OverwriteChanges;

            // BeginLoadData suspends notifications, index maintenance and constraints while Fill
            // loads. EndLoadData turns them back on.
            ret.BeginLoadData();
            idaSQLDatabase.Fill(ret);
            ret.EndLoadData();

            idaSQLDatabase.Dispose();
            cmdSQL.Dispose();

            return ret;
        }

        // This version uses the old provider
        DataTable GetWorkerDataTable_OLEDBWAY(string SQL)
        {
            // Same steps as GetWorkerDataTable_SQLCEWAY, but the command is cast to OleDbCommand.
            // That cast holds only when _conn is the OleDbConnection opened by
            // CreateWorkerDB_OLEDBWAY.
            DbDataAdapter idaSQLDatabase = null;
            DbCommand cmdSQL = _conn.CreateCommand();
            cmdSQL.CommandText = SQL;

            DataTable ret = new DataTable();

            if (_dbType == "SQLCE")
            {
                idaSQLDatabase = new System.Data.OleDb.OleDbDataAdapter((OleDbCommand)cmdSQL);
            }
            
            idaSQLDatabase.AcceptChangesDuringFill = false;
            idaSQLDatabase.FillLoadOption = LoadOption.OverwriteChanges;

            ret.BeginLoadData();
            idaSQLDatabase.Fill(ret);
            ret.EndLoadData();

            idaSQLDatabase.Dispose();
            cmdSQL.Dispose();

            return ret;
        }

        /// <summary>
        /// Builds one table whose columns are named "&lt;table index&gt;_&lt;field name&gt;" and
        /// inserts every row as a literal INSERT on the shared connection. It then indexes each
        /// column. There is no transaction, so each insert stands alone.
        /// </summary>
        public void CreateTableFromDataTableUsingTableNumberPrefixedNames_OLEDBWAY(DataTable dataTable, string tableName, List<TABLEFIELDSPECIFIER> selectedFields, List<TABLESPECIFIER> queryTables)
        {
            // List of Indexes to create (once the data is in place)
            List<string> indexSQLList = new List<string>();

            // Everything runs on the worker's shared connection.
            DbConnection conn = _conn;
            List<string> currentPartialTableObjectsCreated = new List<string>();

            string tableSQL = "CREATE TABLE [" + tableName + "] (";
            string tableSQL_Fields = "";

            // first create the table
            for (int cRec = 0; cRec < selectedFields.Count; cRec++)
            {
                // selectedFields and dataTable.Columns are paired by position. For a field Amount
                // from the second query table, the column is named "1_Amount".
                DataColumn col = dataTable.Columns[cRec];

                if (tableSQL_Fields != "")
                    tableSQL_Fields = tableSQL_Fields + ",";

                #region create field name in the result table
                // make up what the field will be called in the resulting result table
                string nameForColumn = GetTableIndex(selectedFields[cRec].TableName, queryTables) + "_" + selectedFields[cRec].FieldName;
                #endregion

                #region identify appropriate type and setup
                string fieldSQLDefinition = GetFieldSQLDefinition(col, nameForColumn);
                #endregion

                // One index per column, named idx0, idx1 and so on in column order. The statements
                // are only stored here and run after the data is in.
                indexSQLList.Add(string.Format("CREATE INDEX idx{0} ON [{1}] ([{2}])", indexSQLList.Count, tableName, nameForColumn));

                tableSQL_Fields = tableSQL_Fields + fieldSQLDefinition;
            }

            tableSQL = tableSQL + tableSQL_Fields + ")";

            DbCommand cmdSetDatabase = conn.CreateCommand();
            cmdSetDatabase.CommandText = tableSQL;

            // The same command object is reused below for every INSERT and then for every CREATE
            // INDEX.
            cmdSetDatabase.ExecuteNonQuery();

            // now fill the table with the necessary data
            int totalRows = dataTable.Rows.Count;
            int curRow = 0;
            // ShowCancel comes before the first insert so the user can stop a long load.
            if (Interactive)
            {
                ProgressForm.ShowCancel();
            }

            foreach (DataRow row in dataTable.Rows)
            {
                #region adda a row of data into the table
                // The INSERT has no column list, so the VALUES order must match the creation
                // order. That holds because both walk the columns by index.
                string tableSQLInsert = "INSERT INTO [" + tableName + "] VALUES(";

                string tableSQLvalues = "";

                // This walks every dataTable column while CREATE TABLE used selectedFields.Count,
                // so the two counts must be equal for VALUES to fit the table.
                for (int cRec = 0; cRec < dataTable.Columns.Count; cRec++)
                {
                    if (tableSQLvalues != "")
                        tableSQLvalues = tableSQLvalues + ",";

                    if (row[cRec] == DBNull.Value)
                    {
                        tableSQLvalues = tableSQLvalues + "NULL";
                    }
                    else
                    {

                        if (dataTable.Columns[cRec].DataType == typeof(DateTime))
                        {
                            if (_dbType == "ACCESS")
                            {
                                tableSQLvalues = tableSQLvalues + "#" + ((DateTime)row[cRec]).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "#";
                            }
                            else
                            {
                                DateTime dte = (DateTime)row[cRec];
                                tableSQLvalues = tableSQLvalues + "'" + dte.ToString("dd/MMM/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "'";
                            }
                        }
                        else if (dataTable.Columns[cRec].DataType == typeof(bool))
                        {
                            // Booleans are written as 1 or 0 to match the int column that
                            // GetFieldSQLDefinition creates for bool.
                            if ((bool)row[cRec] == true)
                            {
                                tableSQLvalues += "1";
                            }
                            else
                            {
                                tableSQLvalues += "0";
                            }
                        }
                        else if (dataTable.Columns[cRec].DataType == typeof(string))
                        {
                            // Quotes are doubled and NUL characters removed before the length
                            // test, so the 4000 limit applies to the escaped text.
                            string s = row[cRec].ToString().Replace("'", "''").Replace("\0", "");

                            // SQLCE only allows 4000 characters in a field or so, so we need to look out for that
                            if (s.Length > 4000)
                            {
                                // it is a giant string - copied this response: http://stackoverflow.com/questions/2068396/how-can-i-do-a-search-and-replace-in-a-string-using-placeholders
                                s = s.Substring(0, 4000); // restrict the length to 4000

                                // pull out the weird ''s
                                string ReplaceWith = "<AREALLYDIFFICULTTOKENTOFINDINASTRING>";
                                // Cutting at 4000 can split a doubled quote and leave one lone
                                // quote, which would end the literal early. So pairs are parked
                                // under a marker, lone quotes are dropped, and pairs are restored
                                // and doubled again. For example, ab'' cut to ab' ends as ab.
                                s = s.Replace("''", ReplaceWith);
                                s = s.Replace("'", "");
                                s = s.Replace(ReplaceWith, "'");
                                s = s.Replace("'", "''"); // write them back once all the other single quotes have been removed
                            }

                            tableSQLvalues = tableSQLvalues + "'" + s + "'";
                        }
                        else
                        {
                            tableSQLvalues = tableSQLvalues + System.Convert.ToString(row[cRec], System.Globalization.CultureInfo.InvariantCulture);
                        }
                    }
                }

                tableSQLInsert = tableSQLInsert + tableSQLvalues + ")";

                cmdSetDatabase.CommandText = tableSQLInsert;

                // Each row is sent on its own, so a failing row throws out of the method and
                // leaves the rows already inserted in place.
                cmdSetDatabase.ExecuteNonQuery();

                #endregion
                #region update progress
                if (Interactive)
                {
                    // The percentage uses the row count before the increment. For 200 rows, the
                    // 50th row (curRow 49) shows 24, and the last row shows 99, never 100.
                    ProgressForm.ShowProgress((int)(((float)curRow / (float)totalRows) * 100));
                    if (ProgressForm.Cancelled)
                    {
                        #region cleanup
                        // On cancel, the loop stops with the rows inserted so far left in the
                        // table. Index creation and hiding the form still run.
                        break;
                        #endregion
                    }
                }
                curRow++;
                #endregion

            }

            #region Create the indexes now that the table is populated
            // The whole loop sits inside one try, so the first CREATE INDEX that throws ends index
            // creation. The table keeps the indexes made up to that point, and no error reaches
            // the caller.
            try
            {
                foreach (string s in indexSQLList)
                {
                    cmdSetDatabase.CommandText = s;
                    cmdSetDatabase.ExecuteNonQuery();
                }
            }
            catch
            {

            }
            #endregion
            #region update progress form by hiding it (if interactive)
            // Hides both parts of the form only after the indexes are built.
            if (Interactive)
            {
                ProgressForm.HideProgress();
                ProgressForm.HideCancel();
            }
            #endregion
        }

        /// <summary>
        /// The public entry point for prefixed-name tables always takes the parameterised SQLCE
        /// route.
        /// </summary>
        public void CreateTableFromDataTableUsingTableNumberPrefixedNames(DataTable dataTable, string tableName, List<TABLEFIELDSPECIFIER> selectedFields, List<TABLESPECIFIER> queryTables)
        {
            CreateTableFromDataTableUsingTableNumberPrefixedNames_SQLCEWAY(dataTable, tableName, selectedFields, queryTables);
            return;
        }

        /// <summary>
        /// Same naming and index plan as the OLEDBWAY version. The inserts are one prepared,
        /// parameterised INSERT inside a single transaction, with parameter types taken from the
        /// table as the database reports it.
        /// </summary>
        public void CreateTableFromDataTableUsingTableNumberPrefixedNames_SQLCEWAY(DataTable dataTable, string tableName, List<TABLEFIELDSPECIFIER> selectedFields, List<TABLESPECIFIER> queryTables)
        {
            #region local function variables
            // List of Indexes to create (once the data is in place)
            List<string> indexSQLList = new List<string>();
            List<string> currentPartialTableObjectsCreated = new List<string>();
            #endregion

            string tableSQL = "CREATE TABLE [" + tableName + "] (";
            string tableSQL_Fields = "";

            #region create table
            for (int cRec = 0; cRec < selectedFields.Count; cRec++)
            {
                // The precondition is the same as in the OLEDBWAY version: selectedFields[i]
                // describes dataTable.Columns[i].
                DataColumn col = dataTable.Columns[cRec];

                if (tableSQL_Fields != "")
                    tableSQL_Fields = tableSQL_Fields + ",";

                // make up what the field will be called in the resulting result table
                #region create field name in the result table
                string nameForColumn = GetTableIndex(selectedFields[cRec].TableName, queryTables) + "_" + selectedFields[cRec].FieldName;
                #endregion

                // identify appropriate type and setup
                #region identify appropriate type and setup (and ensure max lengths are sufficient)
                string fieldSQLDefinition = GetFieldSQLDefinition(col, nameForColumn);
                #endregion

                // The stored statements are run later inside the transaction, after every row is
                // in.
                indexSQLList.Add(string.Format("CREATE INDEX idx{0} ON [{1}] ([{2}])", indexSQLList.Count, tableName, nameForColumn));

                tableSQL_Fields = tableSQL_Fields + fieldSQLDefinition;
            }

            tableSQL = tableSQL + tableSQL_Fields + ")";

            // The command is created from _conn and later receives the transaction. It runs the
            // CREATE, every INSERT and every CREATE INDEX.
            DbCommand cmdSetDatabase = _conn.CreateCommand();
            cmdSetDatabase.CommandText = tableSQL;

            cmdSetDatabase.ExecuteNonQuery();
            #endregion

            // now fill the table with the necessary data
            // using parameterised inserts in a transaction
            // create a table that matches the datatable we created
            // create a parameterised list of values (typed correctly)
            // create a transaction so that if anything fucks up we can back out easily
            // insert data
            // update progress && check for user cancel
            #region insert data
            int totalRows = dataTable.Rows.Count;
            int curRow = 0;
            if (Interactive)
            {
                ProgressForm.ShowCancel();
            }
            // Selects no rows from the new table, giving back only its columns with the types the
            // engine stored. The parameters below are built from these columns, not from the
            // source DataTable.
            DataTable dtType = GetWorkerDataTable("select * from [" + tableName + "] where 1 =0");

            // Builds one positional placeholder per stored column. For a three-column table the
            // list is "?,?,?".
            string tableSQLValues = "";
            foreach (DataColumn dc in dtType.Columns)
            {
                if (tableSQLValues != "")
                    tableSQLValues = tableSQLValues + ",";

                tableSQLValues = tableSQLValues + "?";
            }

            // Every insert and index statement after this point runs in this transaction, and
            // nothing becomes permanent until the Commit near the end.
            DbTransaction trans = _conn.BeginTransaction(IsolationLevel.ReadCommitted);
            cmdSetDatabase.Transaction = trans;

            // This INSERT has no column list, so the parameters bind in the table's column order,
            // which is the creation order.
            cmdSetDatabase.CommandText = "INSERT INTO [" + tableName + "] VALUES(" + tableSQLValues + ")";
            #endregion

            #region create a parameterised list of values
            foreach (DataColumn dc in dtType.Columns)
            {
                DbParameter param = cmdSetDatabase.CreateParameter();
                #region create correct data type and ensure string lengths are correct
                // A string parameter's Size is the longest value in the matching source column,
                // found by ordinal, with a floor of 10. Lengths 3 and 25 give 25; all values under
                // 10 give 10.
                if (dc.DataType == typeof(string))
                {
                    param.DbType = DbType.String;
                    // size will be setup after this
                    int maxLengthForField = 10; // don't make it too small, but not 255 coz is clunky
                    foreach (DataRow dr in dataTable.Rows)
                    {
                        int len = dr[dc.Ordinal].ToString().Length;

                        if (maxLengthForField < len)
                            maxLengthForField = len;
                    }

                    param.Size = maxLengthForField;

                }
                else if (dc.DataType == typeof(DateTime))
                {
                    param.DbType = DbType.DateTime;
                    param.Size = 20;
                }
                else if (dc.DataType == typeof(Int16))
                {
                    param.DbType = DbType.Int16;
                    param.Size = 2;
                }
                else if (dc.DataType == typeof(Int32))
                {
                    param.DbType = DbType.Int32;
                    param.Size = 4;
                }
                else if (dc.DataType == typeof(Int64))
                {
                    param.DbType = DbType.Int64;
                    param.Size = 8;
                }
                else if (dc.DataType == typeof(float))
                {
                    param.DbType = DbType.Single;
                }
                else if (dc.DataType == typeof(double))
                {
                    param.DbType = DbType.Double;
                }
                else if (dc.DataType == typeof(decimal))
                {
                    param.DbType = DbType.Decimal;
                }
                else
                {
                    // Any other stored type gets a 4000-character ANSI string parameter.
                    param.DbType = DbType.AnsiString;
                    param.Size = 4000; // make it as large as possible, as the export might be larger than 255 characters
                }
                #endregion
                #region setup the input type and add to the parameters
                param.Direction = ParameterDirection.Input;
                cmdSetDatabase.Parameters.Add(param);
                #endregion
            }

            // Prepare runs once, after all parameters are added, so each row only changes
            // parameter values before executing.
            cmdSetDatabase.Prepare();
            #endregion

            #region insert the rows
            foreach (DataRow row in dataTable.Rows)
            {
                // Parameter i is filled from source column i, so the source column order must
                // match the stored column order.
                for (int cRec = 0; cRec < dataTable.Columns.Count; cRec++)
                {
                    if (row[cRec] == DBNull.Value)
                    {
                        cmdSetDatabase.Parameters[cRec].Value = DBNull.Value;
                    }
                    else
                    {

                        if (dataTable.Columns[cRec].DataType == typeof(DateTime))
                        {
                            if (_dbType == "ACCESS")
                            {
                                cmdSetDatabase.Parameters[cRec].Value = "#" + row[cRec].ToString() + "#";
                            }
                            else
                            {
                                DateTime dte = (DateTime)row[cRec];
                                cmdSetDatabase.Parameters[cRec].Value = dte;
                            }
                        }
                        else if (dataTable.Columns[cRec].DataType == typeof(bool))
                        {
                            if ((bool)row[cRec] == true)
                            {
                                cmdSetDatabase.Parameters[cRec].Value = 1;
                            }
                            else
                            {
                                cmdSetDatabase.Parameters[cRec].Value = 0;

                            }
                        }
                        else if (dataTable.Columns[cRec].DataType == typeof(string))
                        {
                            // NUL characters are removed from strings. No quote escaping is needed
                            // because the value travels as a parameter.
                            string s = Convert.ToString(row[cRec]);

                            // we must not allow nulls
                            s = s.Replace("\0", "");

                            cmdSetDatabase.Parameters[cRec].Value = s;
                        }
                        else if (dataTable.Columns[cRec].DataType == typeof(float))
                        {
                            cmdSetDatabase.Parameters[cRec].Value = (float)row[cRec];
                        }
                        else if (dataTable.Columns[cRec].DataType == typeof(double))
                        {
                            cmdSetDatabase.Parameters[cRec].Value = (double)row[cRec];
                        }
                        else if (dataTable.Columns[cRec].DataType == typeof(decimal))
                        {
                            cmdSetDatabase.Parameters[cRec].Value = (decimal)row[cRec];
                        }
                        else
                        {
                            cmdSetDatabase.Parameters[cRec].Value = row[cRec];

                        }
                    }
                }

                // If a row throws, the exception leaves the method before Commit, so the
                // transaction is not committed.
                cmdSetDatabase.ExecuteNonQuery();
                #endregion
                #region update progress
                if (Interactive)
                {
                    // Same progress formula as the OLEDBWAY version: for 200 rows, curRow 49 shows
                    // 24.
                    ProgressForm.ShowProgress((int)(((float)curRow / (float)totalRows) * 100));
                    if (ProgressForm.Cancelled)
                    {
                        #region cleanup
                        break;
                        #endregion
                    }
                }
                curRow++;
                #endregion
            }

            #region Create the indexes now that the table is populated
            // A failing CREATE INDEX is swallowed and ends index creation, but the transaction is
            // still committed below.
            try
            {
                foreach (string s in indexSQLList)
                {
                    cmdSetDatabase.CommandText = s;
                    cmdSetDatabase.ExecuteNonQuery();
                }
            }
            catch
            {

            }
            #endregion

            #region commit the transaction

            // Commit also keeps the rows inserted before a user cancel, so a cancelled load leaves
            // a partly filled table.
            trans.Commit();
            #endregion

            #region update progress form by hiding it (if interactive)
            if (Interactive)
            {
                ProgressForm.HideProgress();
                ProgressForm.HideCancel();
            }
            #endregion
        }

        /// <summary>
        /// Creates a table whose column names are the DataTable's own names, then inserts
        /// literal-valued rows with an explicit column list on the shared connection. It indexes
        /// every column at the end and uses no transaction.
        /// </summary>
        public void CreateTableFromDataTable_OLEDBWAY(DataTable dataTable, string tableName)
        {
            string tableSQL_Fields = "";
            // Despite its name, IndexList holds the bracketed column list used in each INSERT,
            // such as "[A],[B]". The CREATE INDEX statements live in indexSQLList.
            string IndexList = "";

            List<string> indexSQLList = new List<string>(); // List of Indexes to create (once the data is in place)

            System.Data.Common.DbCommand cmdSetDatabase = _conn.CreateCommand();

            string sTableSQL = "CREATE TABLE [" + tableName + "] (";
            foreach (DataColumn col in dataTable.Columns)
            {
                if (tableSQL_Fields != "")
                    tableSQL_Fields = tableSQL_Fields + ",";

                if (IndexList != "")
                {
                    IndexList = IndexList + ",";
                }

                IndexList = IndexList + "[" + col.ColumnName + "]";

                // The column's own name is the field name, so it must be unique and bracket-safe
                // within the table.
                string fieldSQLDefinition = GetFieldSQLDefinition(col, col.ColumnName);

                indexSQLList.Add(string.Format("CREATE INDEX idx{0} ON [{1}] ([{2}])", indexSQLList.Count, tableName, col.ColumnName));

                tableSQL_Fields = tableSQL_Fields + fieldSQLDefinition;
            }

            sTableSQL = sTableSQL + tableSQL_Fields + ")";

            cmdSetDatabase.CommandText = sTableSQL;

            cmdSetDatabase.ExecuteNonQuery();


            // now fill the table with the necessary data
            int totalRows = dataTable.Rows.Count;
            int curRow = 0;
            if (Interactive)
            {
                ProgressForm.ShowCancel();
            }
            foreach (DataRow row in dataTable.Rows)
            {
                // The explicit column list built above pairs each value with its column by name,
                // not by table position.
                string sTableSQLInsert = "INSERT INTO [" + tableName + "](" + IndexList + ") VALUES(";

                string tableSQLvalues = "";

                for (int cRec = 0; cRec < dataTable.Columns.Count; cRec++)
                {
                    if (tableSQLvalues != "")
                        tableSQLvalues = tableSQLvalues + ",";

                    if (row[cRec] == DBNull.Value)
                    {
                        tableSQLvalues = tableSQLvalues + "NULL";
                    }
                    else
                    {

                        if (dataTable.Columns[cRec].DataType == typeof(DateTime))
                        {
                            if (_dbType == "ACCESS")
                            {
                                tableSQLvalues = tableSQLvalues + "#" + ((DateTime)row[cRec]).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "#";
                            }
                            else
                            {
                                DateTime dte = (DateTime)row[cRec];
                                tableSQLvalues = tableSQLvalues + "'" + dte.ToString("dd/MMM/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "'";
                            }
                        }
                        else if (dataTable.Columns[cRec].DataType == typeof(bool))
                        {
                            if ((bool)row[cRec] == true)
                            {
                                tableSQLvalues += "1";
                            }
                            else
                            {
                                tableSQLvalues += "0";
                            }
                        }
                        else if (dataTable.Columns[cRec].DataType == typeof(string))
                        {
                            string s = Convert.ToString(row[cRec]);

                            // we must not allow nulls
                            s = s.Replace("\0", "");

                            // Strings are quoted with embedded quotes doubled, for example it's
                            // becomes 'it''s'.
                            tableSQLvalues = tableSQLvalues + "'" + s.Replace("'", "''").Replace("\0", "") + "'";
                        }
                        else
                        {
                            tableSQLvalues = tableSQLvalues + System.Convert.ToString(row[cRec], System.Globalization.CultureInfo.InvariantCulture);
                        }
                    }
                }

                sTableSQLInsert = sTableSQLInsert + tableSQLvalues + ")";

                cmdSetDatabase.CommandText = sTableSQLInsert;

                cmdSetDatabase.ExecuteNonQuery();
                #region update progress
                if (Interactive)
                {
                    ProgressForm.ShowProgress((int)(((float)curRow / (float)totalRows) * 100));
                    if (ProgressForm.Cancelled)
                    {
                        #region cleanup
                        break;
                        #endregion
                    }
                }
                curRow++;
                #endregion

            }

            #region Create the indexes now that the table is populated
            try
            {
                foreach (string s in indexSQLList)
                {
                    cmdSetDatabase.CommandText = s;
                    cmdSetDatabase.ExecuteNonQuery();
                }
            }
            catch
            {

            }
            #endregion

            #region update progress form by hiding it (if interactive)
            if (Interactive)
            {
                ProgressForm.HideProgress();
                ProgressForm.HideCancel();
            }
            #endregion
        }

        /// <summary>
        /// Splits a table with more than 200 columns into parts of at most 200 source columns. Each
        /// part starts with an Int32 SI_UQE_ID column holding the row number, so the parts can be
        /// matched row to row. A table of 200 columns or fewer is returned alone as the same
        /// object, not a copy.
        /// </summary>
        private DataTable[] GetDataTablePartitioned(DataTable dataTable, string tableName)
        {
            // any table with more than 200 columns will be broken up and joined on the UNIQUEID on access of SQLCE
            // this is a major methodical departure from the way it used to work, which lent itself nicely to jet/access aversion to
            // where you embed dependant data in the database
            // but it makes a hell of a lot more sense here than the alternative
            // the old way just fucked up too often

            List<DataTable> tablesToReturn = new List<DataTable>();
            List<int> splitIndex = new List<int>();

            // Both limits are 200. maxColumnsInDatabase decides whether to split, and topLimit
            // sets the size of each part.
            int topLimit = 200; // we will instil this restriction to make some of the legacy vip problems go away
            int maxColumnsInDatabase = 200; // only certain db engines need breaking up, for everything the factor is so massive as to be insignificant

            if (dataTable.Columns.Count > maxColumnsInDatabase)

            {

                #region divide up the number of columns into manageable chunks

                // splitIndex collects each part's end boundary (exclusive). For 450 columns it
                // becomes 200, 400, 450; for 400 it becomes 200, 400; for 201 it becomes 200, 201,
                // leaving one column in the last part.
                int curVal = topLimit;
                while (curVal < dataTable.Columns.Count)
                {
                    splitIndex.Add(curVal);

                    // When the next step would reach or pass the last column, the real column
                    // count is added as the final boundary.
                    if ((curVal + topLimit) >= dataTable.Columns.Count)
                    {
                        // just use the last one as being this column count
                        splitIndex.Add(dataTable.Columns.Count);
                    }
                    curVal += topLimit;

                }

                // now go through the columns and create a new table for each one, but create the table with a user counter thing
                // Row1 1 fields 1 to 200
                // Row2 1 fields 200 to 400,

                int curTop = 0;
                foreach (int iTopIndex in splitIndex)
                {
                    var tt = new DataTable();
                    // The id column comes first, so each part holds its source columns plus one,
                    // up to 201 in all.
                    var userIDCol = new DataColumn("SI_UQE_ID", typeof(Int32));

                    tt.Columns.Add(userIDCol);
                    for (int cCol = curTop; cCol < iTopIndex; cCol++)
                    {
                        var origCol = dataTable.Columns[cCol];
                        // Only name, type and caption are copied. Expressions, defaults,
                        // constraints and keys of the source column are not carried over.
                        var col = new DataColumn(origCol.ColumnName, origCol.DataType);
                        col.Caption = origCol.Caption;
                        tt.Columns.Add(col);
                    }

                    // Numbering starts at 1 and restarts for each part, so the same source row
                    // gets the same SI_UQE_ID in every part.
                    int cRow = 1;
                    foreach (DataRow row in dataTable.Rows)
                    {
                        List<Object> valuesToInsert = new List<object>();
                        // Values are read by column position from ItemArray, so each part keeps
                        // the source's column order for its slice.
                        object[] origValues = row.ItemArray;
                        valuesToInsert.Add(cRow);
                        for (int cCol = curTop; cCol < iTopIndex; cCol++)
                        {
                            valuesToInsert.Add(origValues[cCol]);
                        }
                        tt.Rows.Add(valuesToInsert.ToArray());

                        cRow++;
                    }
                    tablesToReturn.Add(tt);

                    curTop = iTopIndex;
                }



                #endregion

            }
            else
            {
                // only one table need apply
                tablesToReturn.Add(dataTable);
            }
            return tablesToReturn.ToArray();
        }

        /// <summary>
        /// Loads fullDataTable into the worker database, either as one table or, when it is too
        /// wide, as several part tables. tableSplitInfo is null in the single-table case; otherwise
        /// it records how the columns were spread.
        /// </summary>
        public void CreateTableFromDataTable(DataTable fullDataTable, string tableName, out Evdavia.VIPSQL.VIPSpecific.SplitTable tableSplitInfo)
        {
            DataTable[] tablesToCreate = GetDataTablePartitioned(fullDataTable, tableName);
            
            // Unsplit tables keep the caller's name, and their rows go in through
            // CreateDBTableFromDataTable unchanged.
            if (tablesToCreate.Length == 1)
            {
                tableSplitInfo = null;
                CreateDBTableFromDataTable(fullDataTable, tableName);
                return;
            }

            List<string> tmpCreatedTableNames = new List<string>();
            foreach (DataTable dt in tablesToCreate)
            {
                // Each part is a distinct DataTable object, so IndexOf gives its position. Table
                // "T" split in three becomes T_UQE_0, T_UQE_1 and T_UQE_2.
                var parTableIndex = Array.IndexOf(tablesToCreate, dt);
                var parTableName = tableName + "_UQE_" + parTableIndex;
                tmpCreatedTableNames.Add(parTableName);

                this.CreateDBTableFromDataTable(dt, parTableName);
            }

            // The column names come from the original table without the added SI_UQE_ID column, in
            // their original order.
            List<string> colNamesInTable = new List<string>();

            foreach (DataColumn col in fullDataTable.Columns)
            {
                colNamesInTable.Add(col.ColumnName);
            }
            // The split record pairs the original name and full column list with the part table
            // names, in part order, and flags the table as split.
            tableSplitInfo = new Evdavia.VIPSQL.VIPSpecific.SplitTable()
            {
                TableName = tableName,
                FullTableColumnNames = colNamesInTable.ToArray(),
                SplitTableNames = tmpCreatedTableNames.ToArray(),
                WasTableSplit = true
            };
        }
        /// <summary>
        /// Creates a table named after the DataTable's columns, then inserts every row with one
        /// prepared, parameterised INSERT inside a transaction. Each column is indexed after the
        /// data is in, and everything is committed at the end. The progress form is driven when
        /// Interactive is set.
        /// </summary>
        public void CreateDBTableFromDataTable(DataTable dataTable, string tableName)
        {
            #region create tables
            string tableSQL_Fields = "";
            string fieldList = "";
            string paramList = "";
            List<string> indexSQLList = new List<string>(); // List of Indexes to create (once the data is in place)

            System.Data.Common.DbCommand cmdSetDatabase = _conn.CreateCommand();

            string tableSQL = "CREATE TABLE [" + tableName + "] (";
            // build up sql to create the table and its field names and so that we can also describe
            // what parameters and the ? will be.
            foreach (DataColumn col in dataTable.Columns)
            {
                if (tableSQL_Fields != "")
                    tableSQL_Fields = tableSQL_Fields + ",";

                if (paramList != "")
                {
                    paramList = paramList + ",";
                }

                // One "?" placeholder per column, in the same order as the column list.
                paramList = paramList + "?";

                if (fieldList != "")
                {
                    fieldList = fieldList + ",";
                }

                fieldList = fieldList + "[" + col.ColumnName + "]";

                string fieldSQLDefinition = GetFieldSQLDefinition(col, col.ColumnName);

                // One index per column, idx0 upward, run only after the data is loaded.
                indexSQLList.Add(string.Format("CREATE INDEX idx{0} ON [{1}] ([{2}])", indexSQLList.Count, tableName, col.ColumnName));

                tableSQL_Fields = tableSQL_Fields + fieldSQLDefinition;
            }

            tableSQL = tableSQL + tableSQL_Fields + ")";
            cmdSetDatabase.CommandText = tableSQL;

            cmdSetDatabase.ExecuteNonQuery();
            #endregion

            // now fill the table with the necessary data
            // using parameterised inserts in a transaction
            // create a table that matches the datatable we created
            // create a parameterised list of values (typed correctly)
            // create a transaction so that if anything fucks up we can back out easily
            // insert data
            // update progress && check for user cancel

            #region insert data
            int totalRows = dataTable.Rows.Count;
            int curRow = 0;
            if (Interactive)
            {
                ProgressForm.ShowCancel();
            }
            // Selects no rows, only the stored columns, whose types then decide each parameter's
            // DbType. A bool column was created as int, so its parameter is typed as an integer.
            DataTable dtType = GetWorkerDataTable("select * from [" + tableName + "] where 1 =0");

            DbTransaction trans = _conn.BeginTransaction(IsolationLevel.ReadCommitted);
            cmdSetDatabase.Transaction = trans;

            // Example: "INSERT INTO [T] ([A],[B]) VALUES(?,?)". The named columns fix the order in
            // which the parameters bind.
            string sTableSQLInsert = "INSERT INTO [" + tableName + "] (" + fieldList + ") VALUES(" + paramList + ")";

            cmdSetDatabase.CommandText = sTableSQLInsert;
            #endregion

            #region create a parameterised list of values
            // Parameters are added in stored column order, which matches the fieldList and
            // placeholder order above.
            foreach (DataColumn dc in dtType.Columns)
            {
                DbParameter param = cmdSetDatabase.CreateParameter();
                #region create correct data type and ensure string lengths are correct
                if (dc.DataType == typeof(string))
                {
                    param.DbType = DbType.String;
                    // size will be setup after this
                    int maxLengthForField = 10; // don't make it too small, but not 255 coz is clunky
                    foreach (DataRow dr in dataTable.Rows)
                    {
                        // The length is looked up in the source table by the stored column's name,
                        // so the stored names must match the DataTable's names.
                        int len = dr[dc.ColumnName].ToString().Length;

                        if (maxLengthForField < len)
                            maxLengthForField = len;
                    }


                    param.Size = maxLengthForField;

                }
                else if (dc.DataType == typeof(DateTime))
                {
                    param.DbType = DbType.DateTime;
                    param.Size = 20;
                }
                else if (dc.DataType == typeof(Int16))
                {
                    param.DbType = DbType.Int16;
                    param.Size = 2;
                }
                else if (dc.DataType == typeof(Int32))
                {
                    param.DbType = DbType.Int32;
                    param.Size = 4;
                }
                else if (dc.DataType == typeof(Int64))
                {
                    param.DbType = DbType.Int64;
                    param.Size = 8;
                }
                else if (dc.DataType == typeof(float))
                {
                    param.DbType = DbType.Single;
                }
                else if (dc.DataType == typeof(double))
                {
                    param.DbType = DbType.Double;
                }
                else if (dc.DataType == typeof(decimal))
                {
                    param.DbType = DbType.Decimal;
                }
                else
                {
                    param.DbType = DbType.AnsiString;
                    param.Size = 4000; // make it as large as possible, as the export might be larger than 255 characters
                }
                #endregion
                #region setup the input type and add to the parameters
                param.Direction = ParameterDirection.Input;
                cmdSetDatabase.Parameters.Add(param);
                #endregion
            }

            // Prepare runs once, after all parameters exist, so each row afterwards only needs its
            // values set.
            cmdSetDatabase.Prepare();
            #endregion
            #region insert the rows
            foreach (DataRow row in dataTable.Rows)
            {
                // Parameter i is filled from source column i, matching the order of the INSERT's
                // column list.
                for (int cRec = 0; cRec < dataTable.Columns.Count; cRec++)
                {
                    if (row[cRec] == DBNull.Value)
                    {
                        cmdSetDatabase.Parameters[cRec].Value = DBNull.Value;
                    }
                    else
                    {

                        if (dataTable.Columns[cRec].DataType == typeof(DateTime))
                        {
                            if (_dbType == "ACCESS")
                            {
                                cmdSetDatabase.Parameters[cRec].Value = "#" + row[cRec].ToString() + "#";
                            }
                            else
                            {
                                DateTime dte = (DateTime)row[cRec];
                                cmdSetDatabase.Parameters[cRec].Value = dte;
                            }
                        }
                        else if (dataTable.Columns[cRec].DataType == typeof(bool))
                        {
                            if ((bool)row[cRec] == true)
                            {
                                cmdSetDatabase.Parameters[cRec].Value = 1;
                            }
                            else
                            {
                                cmdSetDatabase.Parameters[cRec].Value = 0;

                            }
                        }
                        else if (dataTable.Columns[cRec].DataType == typeof(string))
                        {
                            // The string is read by column name, then NUL characters are removed.
                            // Quotes pass through unchanged because the value is a parameter.
                            string s = Convert.ToString(row[dataTable.Columns[cRec].ColumnName]);
                            // we must not allow nulls
                            s = s.Replace("\0", "");

                            cmdSetDatabase.Parameters[cRec].Value = s;
                        }
                        else if (dataTable.Columns[cRec].DataType == typeof(float))
                        {
                            cmdSetDatabase.Parameters[cRec].Value = (float)row[cRec];
                        }
                        else if (dataTable.Columns[cRec].DataType == typeof(double))
                        {
                            cmdSetDatabase.Parameters[cRec].Value = (double)row[cRec];
                        }
                        else if (dataTable.Columns[cRec].DataType == typeof(decimal))
                        {
                            cmdSetDatabase.Parameters[cRec].Value = (decimal)row[cRec];
                        }
                        else
                        {
                            cmdSetDatabase.Parameters[cRec].Value = row[cRec];

                        }
                    }
                }

                cmdSetDatabase.ExecuteNonQuery();
                #endregion
                #region update progress
                if (Interactive)
                {
                    // Percentage before the increment: for 1000 rows, curRow 499 gives 49. A
                    // cancel exits the loop, yet the rows so far are committed below.
                    ProgressForm.ShowProgress((int)(((float)curRow / (float)totalRows) * 100));
                    if (ProgressForm.Cancelled)
                        break;
                }
                curRow++;
                #endregion
            }

            #region Create the indexes now that the table is populated
            // The first failing CREATE INDEX is swallowed and stops the rest, and no error reaches
            // the caller.
            try
            {
                foreach (string s in indexSQLList)
                {
                    cmdSetDatabase.CommandText = s;
                    cmdSetDatabase.ExecuteNonQuery();
                }
            }
            catch
            {

            }
            #endregion

            #region commit the transaction
            // Commit makes the inserted rows and the created indexes permanent together.
            trans.Commit();
            #endregion
            #region update progress form by hiding it (if interactive)
            if (Interactive)
            {
                ProgressForm.HideProgress();
                ProgressForm.HideCancel();
            }
            #endregion
        }

        /// <summary>
        /// Runs the SQL on the shared connection and returns a filled, detached DataTable.
        /// </summary>
        public DataTable ExecuteQuery(string SQL)
        {
            return GetWorkerDataTable(SQL);
        }

        /// <summary>
        /// Runs a statement on the shared connection and discards the affected-row count.
        /// </summary>
        public void ExecuteNonQuery(string SQL)
        {
            DbCommand sqlCmd = _conn.CreateCommand();
            sqlCmd.CommandText = SQL;
            sqlCmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Sets a public property by name after converting the value to the property's type. For
        /// example, "5" is stored as 5 in an int property. It returns false when the property is
        /// missing or the conversion or assignment throws.
        /// </summary>
        bool SetProperty(object obj, string propertyName, object val)
        {
            try
            {
                var propertyInfo = obj.GetType().GetProperty(propertyName);
                if (propertyInfo == null)
                    return false;

                val = Convert.ChangeType(val, propertyInfo.PropertyType);
                propertyInfo.SetValue(obj, val, null);
                return true;
            }
            catch
            {

            }
            return false;
        }

        /// <summary>
        /// Runs the SQL into a DataTable, empties every table in the worker database, and then
        /// reopens the same SQL through ADODB. Because the tables are empty by then, the ADODB
        /// result serves only as a field template for MakeRS; the rows copied in come from the
        /// DataTable read before the clear. It returns an in-memory recordset, and the worker
        /// tables are left empty.
        /// </summary>
        public object ExecuteADODBQuery(string SQL)
        {
            // This read must happen before the DELETE statements below, or the returned rows would
            // be lost.
            DataTable dt = ExecuteQuery(SQL);

            string[] tablesToClear = null;

            if (_dbType == "SQLCE")
            {
                // For SQLCE the table list comes from INFORMATION_SCHEMA, excluding views, so only
                // base tables are cleared.
                string sql = "select table_name from information_schema.tables where TABLE_TYPE <> 'VIEW'";
                var data = ExecuteQuery(sql);
                List<string> tableNames = new List<string>();
                foreach (DataRow dr in data.Rows)
                {
                    tableNames.Add(dr[0].ToString());
                }
                tablesToClear = tableNames.ToArray();
            }
            else
            {
                // For other engines the names come from CData's GetSchema_Tables on the ODBC
                // connection string.
                tablesToClear = new CData(_workerADODBConnStr).GetSchema_Tables();
            }
            foreach (string tableName in tablesToClear)
            {
                if (!string.IsNullOrEmpty(tableName))
                {
                    // Clears rows but keeps each table and its columns, so the second run of the
                    // SQL still has its schema to describe.
                    this.ExecuteNonQuery("DELETE from [" + tableName + "]");
                }
            }

            // ADODB objects are created through Activator and driven by InvokeMember, so the
            // property and method names below are bound at run time.
            Type connType = typeof(ADODB.Connection);
            Type recordsetType = typeof(ADODB.Recordset);

            //Create a connection object
            object connection = Activator.CreateInstance(connType);

            // create a recordset object
            object recordset = Activator.CreateInstance(recordsetType);

            object[] parameters = new object[] { this._workerADODBConnStr };

            // The connection uses _workerADODBConnStr: the OLE DB provider string for SQLCE, or
            // the ODBC driver string for Access.
            connType.InvokeMember("ConnectionString", System.Reflection.BindingFlags.SetProperty, null, connection, parameters);

            // open the connection
            connType.InvokeMember("Open", System.Reflection.BindingFlags.InvokeMethod | System.Reflection.BindingFlags.OptionalParamBinding, null, connection, null);

            // client-side cursor
            recordsetType.InvokeMember("CursorLocation", System.Reflection.BindingFlags.SetProperty, null, recordset, new object[] { (ADODB.CursorLocationEnum)2 });

            // A static, read-only open over the emptied tables, from which MakeRS takes field
            // names, types, sizes and nullability.
            object[] openParameters = new object[] { SQL, connection, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1 };

            recordsetType.InvokeMember("Open", System.Reflection.BindingFlags.InvokeMethod, null, recordset, openParameters);

            // MakeRS builds an unopened recordset with matching fields, and OpenAndFillRS then
            // opens it and adds the DataTable's rows.
            var disconnectedRecordset = MakeRS((ADODB.Recordset)recordset);
            OpenAndFillRS(disconnectedRecordset, dt);

            // The rows now live in the ADODB recordset, so the DataTable is released before
            // returning.
            dt.Dispose();

            // The recordset returned does not depend on this connection, so closing it here leaves
            // the result readable.
            connType.InvokeMember("Close", System.Reflection.BindingFlags.InvokeMethod, null, connection, null);

            return disconnectedRecordset;
        }

        /// <summary>
        /// Opens rsDest as an empty client-side recordset built from its appended fields, then adds
        /// one record per DataTable row. Values pair with fields by position, so dt's column order
        /// and count must match rsDest.Fields.
        /// </summary>
        private void OpenAndFillRS(ADODB.Recordset rsDest, DataTable dt)
        {
            rsDest.CursorLocation = ADODB.CursorLocationEnum.adUseClient;

            ADODB.Connection conn = Convert.ChangeType(null, typeof(ADODB.Connection)) as ADODB.Connection;

            rsDest.CacheSize = 50000;
            // With no source and no connection, Open creates the recordset in memory from the
            // fields appended by MakeRS. Optimistic locking lets AddNew and Update add rows.
            rsDest.Open(Type.Missing, Type.Missing, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic, 0);

            int ifieldcount = rsDest.Fields.Count;
            object[] fieldNames = new object[rsDest.Fields.Count];
            object[] fieldValues = new object[rsDest.Fields.Count];



            int i = 0;
            // The field names are read once and reused for every row's Update call.
            foreach (ADODB.Field field in rsDest.Fields)
            {
                fieldNames[i] = field.Name;
                i++;
            }

            // The same value array is reused for each row. Every slot up to dt.Columns.Count is
            // rewritten per row, so no value carries over from the previous row.
            foreach (DataRow row in dt.Rows)
            {
                for (int colIndex = 0; colIndex < dt.Columns.Count; colIndex++)
                {
                    // DBNull becomes a null reference, which ADODB stores as a null field value.
                    if (row[colIndex] == DBNull.Value)
                    {
                        fieldValues[colIndex] = null;
                        continue;
                    }

                    if (dt.Columns[colIndex].DataType == typeof(DateTime))
                    {
                        fieldValues[colIndex] = (DateTime)row[colIndex];
                    }
                    else if (dt.Columns[colIndex].DataType == typeof(decimal))
                    {
                        fieldValues[colIndex] = (decimal)row[colIndex];

                    }
                    else if (dt.Columns[colIndex].DataType == typeof(double))
                    {
                        fieldValues[colIndex] = (double)row[colIndex];
                    }
                    else if (dt.Columns[colIndex].DataType == typeof(float))
                    {
                        fieldValues[colIndex] = (float)row[colIndex];
                    }
                    else if (dt.Columns[colIndex].DataType == typeof(Int64))
                    {
                        fieldValues[colIndex] = (Int64)row[colIndex];
                    }
                    else if (dt.Columns[colIndex].DataType == typeof(Int32))
                    {
                        fieldValues[colIndex] = (Int32)row[colIndex];
                    }
                    else if (dt.Columns[colIndex].DataType == typeof(Int16))
                    {
                        fieldValues[colIndex] = (Int16)row[colIndex];
                    }
                    else if (dt.Columns[colIndex].DataType == typeof(string))
                    {
                        fieldValues[colIndex] = (string)row[colIndex];
                    }
                    else
                    {
                        fieldValues[colIndex] = row[colIndex];
                    }
                }
                // AddNew starts a blank record, and Update fills it in one call from the paired
                // name and value arrays.
                rsDest.AddNew(Type.Missing, Type.Missing);
                rsDest.Update(fieldNames, fieldValues);
            }
        }

        /// <summary>
        /// Builds an unopened ADODB recordset whose fields copy rsSource's type, size, precision,
        /// scale and nullability. A leading numeric table prefix such as "1_" is stripped from each
        /// name, and when a name clashes a digit suffix is added until Append succeeds.
        /// </summary>
        private ADODB.Recordset MakeRS(ADODB.Recordset rsSource)
        {
            ADODB.Recordset rs = null;

            // A fresh recordset with no fields, which the loop below gives one field per source
            // field.
            rs = new ADODB.RecordsetClass();

            foreach (ADODB.Field fieldIn in rsSource.Fields)
            {
                string fname = fieldIn.Name;

                bool addedOk = false;

                // Tries the prefixes "0_" to "99_" in order. For "10_Amount", "1_" does not match
                // "10", so i reaches 10 and the name becomes "Amount".
                for (int i = 0; i < 100; i++)
                {
                    string fnamePattern = i.ToString() + "_";
                    // Once the prefix is longer than the name, no later prefix can fit. For
                    // example, "A" stops at "0_".
                    if (fnamePattern.Length > fname.Length)
                        break;

                    if (fnamePattern == fname.Substring(0, fnamePattern.Length))
                    {
                        fname = fname.Substring(fnamePattern.Length);
                        try
                        {

                            // Only the is-nullable bit of the source attributes is passed on when
                            // the field is appended.
                            rs.Fields.Append(fname, fieldIn.Type, fieldIn.DefinedSize, (ADODB.FieldAttributeEnum)(fieldIn.Attributes & (int)ADODB.FieldAttributeEnum.adFldIsNullable));

                            addedOk = true;
                            break;

                        }
                        catch
                        {
                            // if this failed its possibly because the number at the beginning happens to be in fact part of the name
                            // in which case we will allow it

                            for (int h = 0; h < 100; h++)
                            {
                                // A stripped name that already exists gets a suffix from 0 to 99.
                                // If "0_Amount" and "1_Amount" both arrive, the second one becomes
                                // "Amount0".
                                try
                                {
                                    string fname2 = fname + h.ToString();

                                    rs.Fields.Append(fname2, fieldIn.Type, fieldIn.DefinedSize, (ADODB.FieldAttributeEnum)(fieldIn.Attributes & (int)ADODB.FieldAttributeEnum.adFldIsNullable));

                                    addedOk = true;
                                    fname = fname2;
                                    break;
                                }
                                catch
                                {

                                }
                            }

                            // After one matching prefix, the prefix search ends whether or not a
                            // suffix worked, so a name is stripped at most once.
                            break;
                        }
                    }
                }

                if (!addedOk)
                {
                    // The fallback path for names with no prefix, or when every suffix failed.
                    // Each failure appends the loop number to the growing name, so "Amount"
                    // becomes "Amount0" and then "Amount01".
                    for (int i = 0; i < 5000; i++)
                    {
                        try
                        {
                            int definedSize = fieldIn.DefinedSize;
                            // A field with DefinedSize 0 is appended with size 255.
                            if (definedSize == 0)
                                definedSize = 255;


                            rs.Fields.Append(fname, fieldIn.Type, definedSize, (ADODB.FieldAttributeEnum)(fieldIn.Attributes & (int)ADODB.FieldAttributeEnum.adFldIsNullable));

                            break;
                        }
                        catch
                        {
                            fname = fname + i.ToString();
                        }

                    }

                }
                // Looked up by the final name, whether stripped or suffixed, so each setting lands
                // on the field just appended.
                rs.Fields[fname].Precision = fieldIn.Precision;
                rs.Fields[fname].NumericScale = fieldIn.NumericScale;
                const int isNull = 0x00000040;
                // Clears every attribute bit except the one in isNull and the is-nullable bit. The
                // field's nullability therefore matches the source and no other flags are copied.
                rs.Fields[fname].Attributes = fieldIn.Attributes & (isNull | (int)ADODB.FieldAttributeEnum.adFldIsNullable);
            }

            // The recordset is returned unopened, and OpenAndFillRS opens and fills it.
            return rs;

        }

    }
}

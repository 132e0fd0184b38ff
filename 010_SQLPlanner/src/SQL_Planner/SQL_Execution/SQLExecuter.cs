/*
 * Runs a SQL SELECT, or several SELECTs joined by UNION, by copying the data of the tables in
 * their FROM clauses into a temporary worker database and running the statement there. Execute
 * first strips an embedded <hints> XML block. It then splits the text into SELECTs, parses each
 * one and collects the referenced tables and fields. Tables the VIP Extractor supports are taken
 * from it; the others are read through ODBC, OLE DB or SQL Server with a generated SELECT narrowed
 * by literal filters lifted from the query's WHERE and JOIN conditions. Each table is loaded once
 * into an ACCESS or SQLCE worker database, and table names the worker database split are replaced
 * by derived-table SQL before the rewritten statement runs. The worker table list, the hints and
 * the DebugInfo log are instance state shared by these steps, and the static Utilities execution
 * context is switched from Native to WorkerDB before the final query.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SQL_Planner;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using SQL_Planner.SQL_Token_Types.Keywords;
using SQL_Planner.SQL_Token_Types.Literals;
using System.Data.Common;
using System.Data.OleDb;
using System.Data.Odbc;
using System.Diagnostics;
using System.IO;
using System.Data;
using System.Data.SqlClient;
using System.Windows.Forms;
using System.Threading;
using Microsoft.Win32;
using Evdavia.UNISQL;
using Evdavia.UNISQL.GUI;
using FENLEVIO;
using System.Runtime.InteropServices;
using System.Xml.Serialization;
using Evdavia.UNISQL.Hints;
using Evdavia.VIPSQL.VIPSpecific;
using FENVELIN;

namespace SQL_Planner.SQL_Execution
{
    /// <summary>
    /// Exposed to COM, so its public properties and Execute can be driven from COM clients as well
    /// as from .NET.
    /// </summary>
    [ComVisible(true)]
    public class SQLExecuter
    {
        public string DebugTokens { get; set; }
        public string DebugPatterns { get; set; }
        /// <summary>
        /// Plain-text trace of the run: the masked connection string, schema errors, each generated
        /// worker-table SELECT, row counts and progress steps. Execute only appends to it, so
        /// repeated calls on one instance keep adding to the same text.
        /// </summary>
        public string DebugInfo { get; set; }
        /// <summary>
        /// After a successful run the worker database is deleted only when both this flag and
        /// ExecuteInMemory are false; after a failure Execute deletes it regardless.
        /// </summary>
        public bool KeepWorkerDBAlive { get; set; }
        public bool ExecuteInMemory { get; set; }
        /// <summary>
        /// When true a progress form is shown and updated at each step, and CreateWorkerTables
        /// checks the form's Cancelled flag after every table.
        /// </summary>
        public bool Interactive { get; set; }

        /// <summary>
        /// When true GetOptimizationFilter returns an empty filter, so every row of each table read
        /// from a source connection is copied; only a hinted AddFilter can still narrow it.
        /// </summary>
        public bool NoIntelligentFiltering { get; set; }
        
        public bool NoIntelligentIndexing { get; set; }
        
        /// <summary>
        /// The constructor sets this to -1 to mean "not set"; Execute then copies
        /// NumberOfLeftJoinsSupported into it and publishes it through the static Utilities class.
        /// </summary>
        public int EvdaviaSQLStandardID { get; set; }

        /// <summary>
        /// This value, EncryptionKey, VIPDataPath and VIPCompanyNumber are handed unchanged to the
        /// Extractor constructor.
        /// </summary>
        public bool UseEncryption { get; set; }
        public string EncryptionKey { get; set; }
        public string VIPDataPath { get; set; }

        // Execution specific options
        public string VIPCompanyNumber { get; set; }
        /// <summary>
        /// Used only as the fallback value for EvdaviaSQLStandardID when that is still negative,
        /// and truncated to int.
        /// </summary>
        public long NumberOfLeftJoinsSupported { get; set; }
        /// <summary>
        /// Chooses the worker database kind: "ACCESS" when true, "SQLCE" otherwise.
        /// </summary>
        private bool _useACCESSWorkerDB;
        /// <summary>
        /// Connection used for tables that the extractor does not support and that carry no
        /// ConnectionID. It is written to DebugInfo only after HideConnectionStringSecrets has
        /// masked it.
        /// </summary>
        public string SourceDataConnectionString { get; set; }
        private List<TABLESPECIFIER> _tablesmergedinWORKERTABLE;
        /// <summary>
        /// When set and a hint supplies a join for a table, the table and its join text are wrapped
        /// in the ODBC outer-join escape {oj ...}.
        /// </summary>
        public bool ODBCStyleJoin { get; set; }
        /// <summary>
        /// Chooses between a DataTable result and an ADODB recordset, and also changes how
        /// exceptions are rewrapped in Execute.
        /// </summary>
        public bool ReturnADODBRecordset { get; set; }
        /// <summary>
        /// Holds the tokens of the most recently parsed SELECT only, because GetSQLPatterns
        /// overwrites it for each UNION part.
        /// </summary>
        public List<ISQLEater> Tokens { get; set; }
        private string _parserversiontouse = "CURRENT";
        /// <summary>
        /// Table specifiers of every FROM part of every SELECT, in order and with duplicates and
        /// aliases kept. Execute rebuilds it, and TableFieldSpecifierUnAliasRenamer reads it, so it
        /// must be filled before any filter or field list is rendered.
        /// </summary>
        private List<TABLESPECIFIER> _lstWorkerDBTables;
        /// <summary>
        /// Hints deserialized from the statement; stays null until a statement handled by this
        /// instance carries a &lt;hints&gt; block. Read when filters, joins and indexes are added
        /// to worker tables.
        /// </summary>
        private Hints _hints;

        /// <summary>
        /// Only stores the source connection and the worker database choice; nothing is opened
        /// here. EvdaviaSQLStandardID starts at -1 so Execute knows to derive it.
        /// </summary>
        public SQLExecuter(string sourceDataConnectionString, bool useACCESSWorkerDB)
        {
            this.SourceDataConnectionString = sourceDataConnectionString;
            _tablesmergedinWORKERTABLE = new List<TABLESPECIFIER>();
            _useACCESSWorkerDB = useACCESSWorkerDB;
            _lstWorkerDBTables = new List<TABLESPECIFIER>();

            EvdaviaSQLStandardID = -1;
            UseEncryption = false;
        }

        /// <summary>
        /// Parses one SELECT: TokenScanner2 turns the text into tokens, PatternParser groups them
        /// into clause patterns, and the six clause lists are copied into the struct. For "SELECT a
        /// FROM T WHERE x=1" the GROUPBY, HAVING and ORDERBY lists hold whatever the parser
        /// produces for absent clauses.
        /// </summary>
        private SELECTStatementParts GetSQLPatterns(string sqlStatement)
        {
            TokenScanner2 tokScanner = new TokenScanner2();
            PatternParser parser = new PatternParser(sqlStatement);

            var tokens = tokScanner.Parse(sqlStatement);
            Tokens = tokens;
            parser.Parse(tokens);
            DebugPatterns = " ";

            var result = new SELECTStatementParts
            {
                SELECTparts = parser.SELECT,
                FROMparts = parser.FROM,
                WHEREparts = parser.WHERE,
                GROUPBYparts = parser.GROUPBY,
                HAVINGparts = parser.HAVING,
                ORDERBYparts = parser.ORDERBY,
            };

            return result;
        }

        private List<TABLEFIELDSPECIFIER> GetAllTableFieldsFromSchema(string tableName, string connectionString)
        {
            OdbcConnection conn = new OdbcConnection(connectionString);
            if (conn.State != ConnectionState.Open)
            {
                conn.Open();
            }
            var sql = "SELECT * FROM " + tableName;
            var cmd = new OdbcCommand(sql, conn);
            DbDataAdapter adapter = new OdbcDataAdapter(cmd);

            DataSet dataSetWithSchema = new DataSet();
            try
            {
                adapter.FillSchema(dataSetWithSchema, SchemaType.Source);
            }
            catch (Exception ex)
            {
                DebugInfo = DebugInfo + "\r\n\r\nError in Schema Retrieval:";
                DebugInfo = DebugInfo + "\r\n" + ex.Message;
            }

            var tblflds = new List<TABLEFIELDSPECIFIER>();
            if (dataSetWithSchema.Tables.Count > 0)
            {
                foreach (DataColumn column in dataSetWithSchema.Tables[0].Columns)
                {
                    if (!string.IsNullOrEmpty(column.ColumnName))
                    {
                        var tblfld = new TABLEFIELDSPECIFIER();
                        tblfld.TableName = tableName;
                        tblfld.FieldName = column.ColumnName;
                        tblflds.Add(tblfld);
                    }
                }
            }
            return tblflds;

        }

        /// <summary>
        /// Asks the static Extractor for the columns of a physical table and turns each named
        /// column into a TABLEFIELDSPECIFIER with the given table name, skipping columns whose name
        /// is null or empty. The name must be a real table, not an alias, which is why callers
        /// resolve it with GetTableNameIfAlias first.
        /// </summary>
        private List<TABLEFIELDSPECIFIER> GetAllTableFieldsFromSchema(string tableName)
        {
            var schemaColumns =  Extractor.GetTableSchema(tableName);
            
            var tblflds = new List<TABLEFIELDSPECIFIER>();
            
            foreach (var column in schemaColumns)
            {
                if (!string.IsNullOrEmpty(column.ColumnName))
                {
                    var tblfld = new TABLEFIELDSPECIFIER();
                    tblfld.TableName = tableName;
                    tblfld.FieldName = column.ColumnName;
                    tblflds.Add(tblfld);
                }
            }
            
            return tblflds;
        }

        /// <summary>
        /// Builds the connection string for a table that names a ConnectionID. The first line of
        /// the ini file starting with CONN= gives the path of a Jet database; its connection_info
        /// row for the id and the format template of its connection_type are combined. Returns ""
        /// when no CONN= line exists, and throws when the id has no row.
        /// </summary>
        private string GetEvdaviaConnectionString(int connectionID)
        {
            var connString = "";
            var text = File.ReadAllText(@"c:\evdavia60\evdavia.ini");
            // Splitting on both characters with RemoveEmptyEntries yields the same lines for CRLF
            // and LF files and drops blank lines.
            var lines = text.Split("\r\n".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
            foreach (string line in lines)
            {
                // The prefix test is case-insensitive, but Substring(5) keeps the path after the
                // five characters of "CONN=" in its original case.
                if (line.ToUpper().StartsWith("CONN="))
                {
                    connString = line.Substring(5);
                    break;
                }
            }
            string fullConnectionString = "";
            if (connString != "")
            {
                var infoContext =new CData( 
                    "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + connString + ";Jet OLEDB:Database Password=DATABASE_PASSWORD_PLACEHOLDER;");
                var dtconn = infoContext.GetDataTable("select * from connection_info where id = " + connectionID);

                // The template holds %SERVER%, %CAT%, %UID%, %PWD% and @APPPATH@ tokens, each
                // replaced by the matching connection_info column or the application folder.
                fullConnectionString = infoContext.ExecuteScalar("select format from connection_type where id = " + dtconn.Rows[0]["connection_type_id"].ToString()).ToString() ;
                fullConnectionString = fullConnectionString.Replace("%SERVER%", dtconn.Rows[0]["server"].ToString());
                fullConnectionString = fullConnectionString.Replace("%CAT%", dtconn.Rows[0]["catalog"].ToString());
                fullConnectionString = fullConnectionString.Replace("%UID%", dtconn.Rows[0]["uid"].ToString());
                var pwd = dtconn.Rows[0]["pwd"].ToString();
                if (!string.IsNullOrEmpty(pwd))
                {
                    pwd = "CONNECTION_PASSWORD_PLACEHOLDER";
                }
                fullConnectionString = fullConnectionString.Replace("%PWD%", pwd);
                fullConnectionString = fullConnectionString.Replace("@APPPATH@", @"c:\evdavia60");

            }
            return fullConnectionString;
        }

        public List<TABLEFIELDSPECIFIER> GetFieldEquivalentsFromJoins(TABLEFIELDSPECIFIER tblfld)
        {
            return null;
        }

        /// <summary>
        /// Resolves an alias within one SELECT: the first FIRSTTABLE or join whose alias equals the
        /// input exactly (case-sensitive) gives its table name; otherwise the input is returned
        /// unchanged, so a real table name passes through. With FROM CLIENT c JOIN ORDERS o, "o"
        /// yields "ORDERS" and "ORDERS" yields "ORDERS".
        /// </summary>
        private string GetTableNameIfAlias(SELECTStatementParts selectStatementParts, string possibleALIAS)
        {
            string result = possibleALIAS;
            foreach (ISQLPatternEater isqlPart in selectStatementParts.FROMparts)
            {
                // Exact type check, so a subclass of FIRSTTABLE is matched only if it also
                // implements IJOIN.
                if (isqlPart.GetType() == typeof(FIRSTTABLE))
                {
                    if ((isqlPart as FIRSTTABLE).Table.AliasName == possibleALIAS)
                    {
                        result = (isqlPart as FIRSTTABLE).Table.TableName;
                        break;
                    }
                }
                else if (isqlPart is IJOIN)
                {
                    if ((isqlPart as IJOIN).Table.AliasName == possibleALIAS)
                    {
                        result = (isqlPart as IJOIN).Table.TableName;
                        break;
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// For every alias.* pattern in any SELECT list, resolves the alias and stores the table's
        /// full schema column list in FieldsInvolved, so later field collection sees concrete
        /// columns. Execute runs it after parsing and before worker tables are planned.
        /// </summary>
        private void FillFieldsInvolvedForAnyALLFIELDs(List<SELECTStatementParts> selectStatementPartsList)
        {
            foreach (SELECTStatementParts selectStatementParts in selectStatementPartsList)
            {
                foreach (ISQLPatternEater isqlpattern in selectStatementParts.SELECTparts)
                {
                    if (isqlpattern.GetType() == typeof (Evdavia.UNISQL.SQL_Patterns.SELECTPatterns.ALLTABLEFIELDS))
                    {
                        Evdavia.UNISQL.SQL_Patterns.SELECTPatterns.ALLTABLEFIELDS allTableField =isqlpattern as Evdavia.UNISQL.SQL_Patterns.SELECTPatterns.ALLTABLEFIELDS;
                        allTableField.FieldsInvolved = GetAllTableFieldsFromSchema(GetTableNameIfAlias(selectStatementParts,allTableField.TableName));
                    }
                }
            }
  
        }

        /// <summary>
        /// Callback passed to ToString of conditions and fields so that generated source SQL names
        /// physical tables instead of aliases. With a worker entry CLIENT alias c, the field c.NAME
        /// renders as "CLIENT"."NAME". Unmatched fields and any non-field pattern keep their own
        /// ToString.
        /// </summary>
        public string TableFieldSpecifierUnAliasRenamer(ISQLPatternEater tblfld)
        {
            if (tblfld.GetType() == typeof (TABLEFIELDSPECIFIER))
            {
                TABLEFIELDSPECIFIER tblFld = (TABLEFIELDSPECIFIER) tblfld;
                string result = tblFld.ToString();
                // The first entry whose alias matches case-insensitively wins; entries without an
                // alias are skipped, so a field qualified by a plain table name is left as
                // written.
                foreach (TABLESPECIFIER tableSpecifier in _lstWorkerDBTables)
                {
                    if (!string.IsNullOrEmpty(tableSpecifier.AliasName))
                    {
                        if (tblFld.TableName.ToUpper() ==
                            tableSpecifier.AliasName.ToUpper())
                        {
                            result = "\"" + tableSpecifier.TableName + "\"" + "." + "\"" + tblFld.FieldName + "\"";
                            break;
                        }
                    }
                }
                return result;
            }
            return tblfld.ToString();
        }
        
        /// <summary>
        /// Counts FROM tables whose name equals tableName exactly (case-sensitive). For the self
        /// join SUB_CLIENT r0 JOIN SUB_CLIENT r1 the count is 2, so it returns true. Such tables
        /// get no lifted filter because one worker copy serves every alias, and a filter written
        /// for one alias would drop rows that another alias needs.
        /// </summary>
        private bool IsTableAliasedUsedMoreThanOnceViaALIAS(string tableName, SELECTQuery fullSQLQuery)
        {
            int iUseCount = 0;
            foreach (TABLESPECIFIER tableSpecifier in fullSQLQuery.FROM.Tables)
            {
                if (tableSpecifier.TableName == tableName)
                {
                    iUseCount++;
                }
            }

             return (iUseCount > 1);
        }

        /// <summary>
        /// Returns a source-side filter for one condition container: each condition comparing a
        /// column of a table in fortables with a literal is rendered, and these are AND-joined with
        /// the results of nested containers and wrapped in parentheses. For (c.ID = 5 AND c.NAME =
        /// o.NAME) with fortables [CLIENT c] the result is ("CLIENT"."ID" = 5); an OR at this level
        /// yields "".
        /// </summary>
        private string GetConditionContainerAvailbleFilter(List<TABLESPECIFIER> fortables, CONDITIONCONTAINER condcont, SELECTQuery fullSQLQuery)
        {
            string result = "";
            bool hasOROperator = false;
            
            // An OR anywhere among this container's own parts stops the scan. The result is later
            // cleared because keeping only some branches of an OR would drop rows that the other
            // branch admits.
            foreach (object o in condcont.Parts)
            {
                if (o is IBooleanOperator)
                {
                    if (o.GetType() == typeof (OR))
                    {
                        hasOROperator = true;
                        break;
                    }
                    continue;
                }

                // Both sides are checked, so literal = column qualifies as well as column =
                // literal. Column-to-column conditions never qualify because the other side is
                // never a literal.
                if (o.GetType() == typeof(CONDITION))
                {
                    CONDITION condition = o as CONDITION;
                    if (condition.LHS.GetType() == typeof (TABLEFIELDSPECIFIER))
                    {
                        TABLEFIELDSPECIFIER lhsTableField = condition.LHS as TABLEFIELDSPECIFIER;
                        bool tableFound = false;
                        foreach (TABLESPECIFIER tableSpecifier in fortables)
                        {
                            // A column matches by table name or by alias, case-insensitively. The
                            // first fortables entry that matches decides, and a self-joined table
                            // turns the match off.
                            if (lhsTableField.TableName.ToUpper() == tableSpecifier.TableName.ToUpper())
                            {
                                tableFound = true;
                                tableFound = tableFound &&
                                             !IsTableAliasedUsedMoreThanOnceViaALIAS(tableSpecifier.TableName,
                                                                                     fullSQLQuery);
                                break;
                            }
                            if (!string.IsNullOrEmpty(tableSpecifier.AliasName))
                            {
                                if (lhsTableField.TableName.ToUpper() == tableSpecifier.AliasName.ToUpper())
                                {
                                    tableFound = true;
                                    tableFound = tableFound &&
                                                 !IsTableAliasedUsedMoreThanOnceViaALIAS(tableSpecifier.TableName,
                                                                                         fullSQLQuery);
                                    break;
                                }
                            }
                        }
                        if (tableFound)
                        {
                            // Only string, number, ODBC date, ODBC timestamp and ACCESS date
                            // literals are accepted; any other right-hand side leaves the
                            // condition out of the filter.
                            if (condition.RHS.GetType() == typeof (SingleQuoteStringLiteral) ||
                                condition.RHS.GetType() == typeof (NumberLiteral)
                                || condition.RHS.GetType() == typeof (ODBCDateLiteral)
                                || condition.RHS.GetType() == typeof (ODBCTimestampLiteral)
                                || condition.RHS.GetType() == typeof (ACCESSDateLiteral))
                            {
                                if (result != "")
                                {
                                    result += "\r\n AND ";
                                }
                                // Rendered through the unalias renamer, so alias.field becomes
                                // "Table"."field", which the source database can resolve because
                                // it has no such alias.
                                result += condition.ToString(TableFieldSpecifierUnAliasRenamer,false, false);
                            }
                        }
                    }
                    if (condition.RHS.GetType() == typeof(TABLEFIELDSPECIFIER))
                    {
                        TABLEFIELDSPECIFIER rhsTableField = condition.RHS as TABLEFIELDSPECIFIER;
                        bool tableFound = false;
                        foreach (TABLESPECIFIER tableSpecifier in fortables)
                        {
                            if (rhsTableField.TableName.ToUpper() == tableSpecifier.TableName.ToUpper())
                            {
                                tableFound = true;
                                tableFound = tableFound &&
                                             !IsTableAliasedUsedMoreThanOnceViaALIAS(tableSpecifier.TableName,
                                                                                     fullSQLQuery);
                                break;
                            }

                            if (!string.IsNullOrEmpty(tableSpecifier.AliasName))
                            {
                                if (rhsTableField.TableName.ToUpper() == tableSpecifier.AliasName.ToUpper())
                                {
                                    tableFound = true;
                                    tableFound = tableFound &&
                                                 !IsTableAliasedUsedMoreThanOnceViaALIAS(tableSpecifier.TableName,
                                                                                         fullSQLQuery);
                                    break;
                                }
                            }
                        }
                        if (tableFound)
                        {
                            if (condition.LHS.GetType() == typeof (SingleQuoteStringLiteral) ||
                                condition.LHS.GetType() == typeof (NumberLiteral)
                                || condition.LHS.GetType() == typeof (ODBCDateLiteral)
                                || condition.LHS.GetType() == typeof (ODBCTimestampLiteral)
                                || condition.LHS.GetType() == typeof (ACCESSDateLiteral)
                                )
                            {
                                if (result != "")
                                {
                                    result += "\r\n AND ";
                                }
                                result += condition.ToString(TableFieldSpecifierUnAliasRenamer,false,false);
                            }
                        }
                    }
                }
                else if (o.GetType() == typeof(CONDITIONCONTAINER))
                {
                    // A nested container applies its own OR rule only to itself; a non-empty
                    // result is ANDed in here.
                    string contResult = this.GetConditionContainerAvailbleFilter(fortables, o as CONDITIONCONTAINER, fullSQLQuery);
                    if (contResult != "")
                    {
                        if (result != "")
                        {
                            result += "\r\nAND ";
                        }
                        result += contResult;
                    }
                }
            }

            // Clears conditions gathered before the OR was reached as well as any after it.
            if(hasOROperator)
            {
                result = "";
            }

            if (result != "")
            {
                result = "(" + result + ")";
            }

            return result;
        }

        /// <summary>
        /// Builds the WHERE text that narrows the rows copied for the tables in fortables from one
        /// SELECT. Filters from join ON containers are ORed together, filters from top-level WHERE
        /// containers are ANDed, and the two groups are ANDed. An empty return means the rows
        /// cannot be narrowed, which CreateWorkerTables treats as "copy everything".
        /// </summary>
        private string GetOptimizationFilter(List<TABLESPECIFIER> fortables, SELECTQuery fullSQLQuery)
        {
            string whereResult = "";
            string joinResult = "";
            string fromWhereResult = "";

            if (NoIntelligentFiltering)
            {
                return "";
            }

            foreach (ISQLPatternEater fromPart in fullSQLQuery.FROM.Items)
            {
                if (fromPart is IJOIN)
                {
                    // The ON clause of a LEFT JOIN only narrows the joined table, that of a RIGHT
                    // JOIN only the other tables. The preserved table keeps all of its rows.
                    if ((fromPart is LEFTJOIN || fromPart is RIGHTJOIN) && (fromPart is RIGHTJOIN) == fortables.Exists(t => t.TableName.ToUpper() == (fromPart as IJOIN).Table.TableName.ToUpper()))
                    {
                        continue;
                    }
                    // Only joins whose JoinConditions is null contribute, through their
                    // JoinConditionContainer; other joins add nothing to the filter.
                    if ((fromPart as IJOIN).JoinConditions == null)
                    {
                        CONDITIONCONTAINER conditionContainer =
                            (fromPart as IJOIN).JoinConditionContainer;
                        string result = GetConditionContainerAvailbleFilter(fortables, conditionContainer, fullSQLQuery);
                        if (result != "")
                        {
                            if (joinResult != "")
                            {
                                joinResult += "\r\n OR ";
                            }
                            joinResult += result;
                        }
                    }
                }
            }

            if (!string.IsNullOrEmpty(joinResult))
            {
                joinResult = "(" + joinResult + ")";
            }

            // Only top-level WHERE items that are CONDITIONCONTAINERs contribute. A top-level OR
            // discards everything gathered from the WHERE, since any row could qualify through the
            // other branch.
            foreach (var whereClauseItem in fullSQLQuery.WHERE.Items)
            {
                if (whereClauseItem is IBooleanOperator)
                {
                    if (whereClauseItem.GetType() == typeof(OR))
                    {
                        fromWhereResult = "";
                        break;
                    }
                    continue;
                }

                if (whereClauseItem.GetType() == typeof(CONDITIONCONTAINER))
                {
                    CONDITIONCONTAINER contitionContainer = whereClauseItem as CONDITIONCONTAINER;

                    var result = GetConditionContainerAvailbleFilter(fortables, contitionContainer, fullSQLQuery);
                    if (result != "")
                    {
                        if (fromWhereResult != "")
                        {
                            fromWhereResult += "\r\n AND ";
                        }
                        fromWhereResult += result;
                    }
                }
            }
            // With join part ((j1)) and where part (w1) the result is ((j1)) followed by a line
            // break, "AND " and (w1); either part alone is returned as is.
            whereResult = joinResult;
            if (whereResult != "" && fromWhereResult != "")
            {
                whereResult += "\r\nAND ";
            }
            whereResult += fromWhereResult;

            return whereResult;
        }


        /// <summary>
        /// Opens the connection string with ODBC first, then OLE DB if that fails, then SqlClient.
        /// The SqlClient failure is the one rethrown. ODBC gets a 120-second connect timeout, and
        /// the command gets a 1200-second timeout whichever provider opened.
        /// </summary>
        private DataTable GetDataTable(string connString, string SQL)
        {
            DbConnection cnn = null;
            DbDataAdapter adp = null;
            DbCommand cmd = null;


            DataTable result = new DataTable();

            {
                try
                {
                    OdbcConnection odbcConn = new OdbcConnection(connString);
                    odbcConn.ConnectionTimeout = 120;
                    odbcConn.Open();
                    cnn = odbcConn;
                    adp = new OdbcDataAdapter();
                }
                catch
                {
                    try
                    {
                        OleDbConnection oledbConn = new OleDbConnection(connString);
                        oledbConn.Open();
                        cnn = oledbConn;
                        adp = new OleDbDataAdapter();
 
                    }
                    catch
                    {
                        try
                        {
                            SqlConnection ssconn = new SqlConnection(connString);
                            ssconn.Open();
                            cnn = ssconn;
                            adp = new SqlDataAdapter( );

                        } catch
                        {
                            throw;
                        }
                    }
                }
            }

            cmd = cnn.CreateCommand();
            cmd.CommandTimeout = 1200;
            cmd.CommandText = SQL;
            adp.SelectCommand = cmd;
            // With AcceptChangesDuringFill false the filled rows stay in the Added state instead
            // of Unchanged; OverwriteChanges sets how incoming values replace existing ones.
            adp.AcceptChangesDuringFill = false; ;
            adp.FillLoadOption = LoadOption.OverwriteChanges;

            // BeginLoadData suspends notifications, index maintenance and constraint checks during
            // Fill. EndLoadData turns them back on and throws if the loaded rows break a
            // constraint.
            result.BeginLoadData();
            adp.Fill(result);
            result.EndLoadData();
            adp.Dispose(); cmd.Dispose();

            // The connection is closed once the table is filled, so the returned DataTable is
            // disconnected from the source.
            cnn.Close();
            return result;
        }

        /// <summary>
        /// Cuts the first &lt;hints&gt;...&lt;/hints&gt; block out of the statement, deserializes
        /// it into _hints and returns the remaining SQL. "SELECT * FROM T
        /// &lt;hints&gt;...&lt;/hints&gt;" becomes "SELECT * FROM T ". A statement without
        /// "&lt;hints&gt;" is returned unchanged and leaves _hints as it was.
        /// </summary>
        private string ProcessHintsAndRemoveFromSQLStatement(string sqlStatement)
        {
            var sqlStatementWithoutHints = sqlStatement;
            if (sqlStatement.IndexOf("<hints>") >= 0)
            {
                try
                {
                    var startIndex = sqlStatement.IndexOf("<hints>");
                    var endIndex = sqlStatement.IndexOf("</hints>");

                    var sqlStatementPart1 = sqlStatement.Substring(0, startIndex);
                    // endIndex + 8 skips the eight characters of "</hints>".
                    var sqlStatementPart2 = sqlStatement.Substring(endIndex+8);
                    // The length works out to endIndex + 8 - startIndex, covering "<hints>"
                    // through the end of "</hints>". With the opening tag at 10 and the closing
                    // tag at 30 the length is 28, spanning characters 10 to 37.
                    var sqlStatementWithHints = sqlStatement.Substring(startIndex,
                                                                       ((endIndex + 7) - startIndex) + 1);

                    XmlSerializer ser = new XmlSerializer(typeof (Hints));
                    var tr = new StringReader(sqlStatementWithHints);
                    var hints = (Hints) ser.Deserialize(tr);
                    _hints = hints;

                    if (hints.UseParserVersion != null)
                    {
                        if (!string.IsNullOrEmpty(hints.UseParserVersion.Version))
                        {
                            _parserversiontouse = hints.UseParserVersion.Version;
                        }
                    }

                    sqlStatementWithoutHints = sqlStatementPart1 + sqlStatementPart2;
                }
                catch (Exception ex)
                {
                    // Any failure is rewrapped with the XML error message, including a missing
                    // "</hints>", where IndexOf returns -1 and Substring throws.
                    throw new Exception(
                        "Error processing hints - please ensure that hints format is correct\r\n\r\n" + "Error: " + ex.Message);
                }
            }

            return sqlStatementWithoutHints;
        }

        /// <summary>
        /// Collects the table of every FROM part whose exact type is FIRSTTABLE or one of the four
        /// join types, in statement order across all SELECTs. Duplicates and aliases are kept, so
        /// FROM A a JOIN A b yields two entries.
        /// </summary>
        private List<TABLESPECIFIER> GetTablesToCreateInTemporaryWorkerDatabase(
            List<SELECTStatementParts> selectStatementPartsList)
        {
            List<TABLESPECIFIER> lstWorkerDBTables = new List<TABLESPECIFIER>();
            foreach (var selectStatementParts in selectStatementPartsList)
            {
                for (var counter = 0; counter < selectStatementParts.FROMparts.Count; counter++ )
                {
                    ISQLPatternEater spart = selectStatementParts.FROMparts[counter];
                    if (spart.GetType() == typeof(FIRSTTABLE))
                    {
                        lstWorkerDBTables.Add((spart as FIRSTTABLE).Table);
                    }

                    if (spart.GetType() == typeof(INNERJOIN))
                    {
                        INNERJOIN join = (INNERJOIN)spart;
                        lstWorkerDBTables.Add(join.Table);
                    }

                    if (spart.GetType() == typeof(FULLJOIN))
                    {
                        FULLJOIN join = (FULLJOIN)spart;
                        lstWorkerDBTables.Add(join.Table);
                    }
                    if (spart.GetType() == typeof(LEFTJOIN))
                    {
                        LEFTJOIN join = (LEFTJOIN)spart;
                        lstWorkerDBTables.Add(join.Table);
                    }

                    if (spart.GetType() == typeof(RIGHTJOIN))
                    {
                        RIGHTJOIN join = (RIGHTJOIN)spart;
                        lstWorkerDBTables.Add(join.Table);
                    }
                }
            }
            return lstWorkerDBTables;
        }

        /// <summary>
        /// Masks the values of Password, PWD and Jet OLEDB:Database Password;
        /// DbConnectionStringBuilder matches keys case-insensitively, so "pwd=" is masked too. Null
        /// or empty input is returned unchanged, and text the builder cannot parse becomes
        /// "(hidden)".
        /// </summary>
        private static string HideConnectionStringSecrets(string connectionString)
        {
            if (string.IsNullOrEmpty(connectionString))
            {
                return connectionString;
            }
            try
            {
                var builder = new DbConnectionStringBuilder();
                builder.ConnectionString = connectionString;
                foreach (var key in new[] { "Password", "PWD", "Jet OLEDB:Database Password" })
                {
                    if (builder.ContainsKey(key))
                    {
                        builder[key] = "*****";
                    }
                }
                // The rebuilt string comes from the builder, so its quoting and spacing can differ
                // from the input.
                return builder.ConnectionString;
            }
            catch (ArgumentException)
            {
                return "(hidden)";
            }
        }
        
        /// <summary>
        /// Runs the whole pipeline and returns a DataTable, or an ADODB recordset when
        /// ReturnADODBRecordset is set. The steps are: strip hints, split on UNION, parse, expand *
        /// fields, collect tables, extract, load worker tables, add hinted indexes, rewrite split
        /// tables, run the query and clean up. The order matters, because each step reads state the
        /// one before it leaves on this instance.
        /// </summary>
        public object Execute(string SQLStatement)
        {
            DebugInfo = DebugInfo + "Connection String:\r\n" + HideConnectionStringSecrets(SourceDataConnectionString);
            // Hints are removed before the UNION split, so the XML is never parsed as SQL and
            // _hints is set before worker tables are built.
            SQLStatement = ProcessHintsAndRemoveFromSQLStatement(SQLStatement);
            
            WorkerDB objWorkerDB = null;
            fmProgress frm = null;
            // Reset on every call so tables from an earlier call reach neither the renamer nor the
            // worker database.
            _lstWorkerDBTables = new List<TABLESPECIFIER>();
            
            if (EvdaviaSQLStandardID < 0)
            {
                EvdaviaSQLStandardID = (int)NumberOfLeftJoinsSupported;
            }

            // Utilities is static and shared by every executer in the process. It stays Native
            // while source-side SQL is generated and switches to WorkerDB just before the final
            // query.
            Utilities.EvdaviaSQLStandardID = EvdaviaSQLStandardID;
            Utilities.CurrentSQLExecutionContext = Utilities.SQLExecutionContext.Native;
            try
            {
                if (Interactive)
                {
                    frm = new fmProgress("  Executing via VIP Data Extractor", "Initialising custom SQL execution", false);
                    frm.Show();
                    frm.UpdateDescription("Parsing SQL query");
                }

                // Each UNION part is parsed on its own. The parts list and the query list are
                // filled in the same loop, so index i names the same SELECT in both, which
                // GetAllDistinctTablesAndTheirFields... relies on.
                var statements =  GetSELECTStatementsFromSQLStatement(SQLStatement);
                var selectStatementPartsList = new List<SELECTStatementParts>();
                var selectStatementObjectsList = new List<SELECTQuery>();

                foreach (var statementStr in statements)
                {
                    SELECTStatementParts selecStatementParts = GetSQLPatterns(statementStr);
                    SELECTQuery selectStatementObject = new SELECTQuery(selecStatementParts.SELECTparts,
                       selecStatementParts.FROMparts,
                       selecStatementParts.WHEREparts,
                       selecStatementParts.GROUPBYparts,
                       selecStatementParts.HAVINGparts,
                       selecStatementParts.ORDERBYparts);

                    selectStatementPartsList.Add(selecStatementParts);
                    selectStatementObjectsList.Add(selectStatementObject);
                }
                if (Interactive)
                {
                    frm.UpdateDescription("Analyzing query");
                }
                // Runs before table collection and extractor setup so that alias.* selections
                // already carry their column lists.
                FillFieldsInvolvedForAnyALLFIELDs(selectStatementPartsList);                
                _lstWorkerDBTables.AddRange(GetTablesToCreateInTemporaryWorkerDatabase(selectStatementPartsList));
                if (Interactive)
                {
                    frm.UpdateDescription("Executing native database SQL query");
                }

                objWorkerDB = CreateWorkerDBInstance();
                objWorkerDB.Interactive = Interactive;
                objWorkerDB.ProgressForm = frm;
                if (Interactive)
                {
                    frm.UpdateDescription("Extracting data...");
                }
                DebugInfo += "\r\n\r\nInitialising VIP Data Extractor";
                // The extractor is given every distinct physical table with its needed fields
                // before ExtractData runs; it throws first if VIP Insight is not running.
                var vipDataExtractor = CreateAndInitializeVIPDataExtractor(_lstWorkerDBTables, selectStatementObjectsList, selectStatementPartsList);

                DebugInfo += "\r\n\r\nCalling VIP Data Extraction...";
                vipDataExtractor.ExtractData();

                List<SplitTable> splitTables;
                // splitTables receives the tables that the worker database stored in split form;
                // the SQL rewrite below needs them.
                CreateWorkerTables(_lstWorkerDBTables,selectStatementObjectsList, frm, objWorkerDB, vipDataExtractor, out splitTables);

                // Called only after CreateWorkerTables has read every supported table through
                // GetTable.
                vipDataExtractor.ClearTemporaryFiles();

                // Hinted indexes run after all worker tables exist, so the index SQL can refer to
                // any of them.
                CreateAnyAdditionalTableIndexesDefinedInHints(objWorkerDB);

                // The rewrite can only happen here because split tables are known only once the
                // worker tables have been created.
                SQLStatement = ReplaceTablesThatWereSplitWithJoinedSplitTables(SQLStatement, splitTables);
                Utilities.CurrentSQLExecutionContext = Utilities.SQLExecutionContext.WorkerDB;
                Utilities.WorkerDBType = objWorkerDB.DBType;

                object result = null;
                if (Interactive)
                {
                    frm.UpdateDescription("Executing query");
                }
                if (!ReturnADODBRecordset)
                {
                    result = ExecuteAgainstWorkerDB(objWorkerDB,SQLStatement);
                }
                else
                {
                    result = ExecuteAgainstWorkerDBAndGetADODBRecordset(objWorkerDB, SQLStatement);
                }

                GC.Collect();
                GC.WaitForPendingFinalizers();


                // With ExecuteInMemory or KeepWorkerDBAlive set, the worker database is left in
                // place after success.
                if (!KeepWorkerDBAlive && !ExecuteInMemory)
                {
                    objWorkerDB.Delete();
                }

                if (Interactive)
                {
                    frm.UpdateDescription("Query execution complete");
                    frm.Close();
                }
                DebugInfo += "\r\n\r\nQuery execution complete";

                return result;
            }
            catch (Exception ex)
            {
                // Deletion is tried up to three times, immediately, after 1 second and after 5
                // more seconds. A final failure is swallowed so the original exception still
                // propagates.
                if (objWorkerDB != null)
                {
                    try
                    {
                        objWorkerDB.Delete();
                    }
                    catch
                    {
                        try
                        {
                            Thread.Sleep(1000);
                            objWorkerDB.Delete();

                        }
                        catch
                        {
                            try
                            {
                                Thread.Sleep(5000);
                                objWorkerDB.Delete();
                            }
                            catch
                            {
                            }
                        }
                    }
                }

                if (Interactive)
                {
                    // frm is null when the error happened before the progress form was created.
                    if (frm != null)
                    {
                        frm.UpdateDescription("ERROR");
                        frm.Close();
                    }
                }
                // In ADODB mode an OleDbException is rethrown as a new Exception with the same
                // message and the original as inner exception. Other errors are rethrown with
                // their stack kept.
                if (ReturnADODBRecordset)
                {
                    if (ex is OleDbException)
                    {
                        OleDbException rex = (OleDbException)ex;
                        string exMessage = rex.Message;
                        if (rex.InnerException != null)
                        {
                            exMessage = exMessage + "\r\n\r\n" + rex.InnerException.Message;
                        }
                        throw new Exception(rex.Message, rex);
                    }
                    else
                    {
                        throw;
                    }
                }
                else
                {
                    // Without ADODB, a TargetInvocationException is replaced by a plain Exception
                    // carrying only the inner exception's message; other errors are rethrown
                    // unchanged.
                    if (ex is System.Reflection.TargetInvocationException)
                    {
                        throw new Exception(ex.InnerException.Message);
                    }
                    else
                    {
                        throw;
                    }
                }
            }
        }

        /// <summary>
        /// Replaces each split table's name with its derived-table SQL wherever it appears as a
        /// table, but not where it qualifies a column. SELECT "T".a FROM "T" becomes SELECT "T".a
        /// FROM followed by the derived SQL, and the trailing space added at the start remains in
        /// the result.
        /// </summary>
        private string ReplaceTablesThatWereSplitWithJoinedSplitTables(string sqlStatement, List<SplitTable> splitTables)
        {
            // The extra trailing space lets a name at the very end of the statement match the "
            // name " pattern.
            var newSqlStatement = sqlStatement + " ";
            // Line breaks and tabs become space-padded tokens, so a name next to one is bounded by
            // spaces and matches the unquoted patterns below; they are turned back at the end.
            newSqlStatement = newSqlStatement.Replace("\r", " ~CARRIAGERETURN~ ");
            newSqlStatement = newSqlStatement.Replace("\n", " ~LINEFEED~ ");
            newSqlStatement = newSqlStatement.Replace("\t", " ~TAB~ ");
            foreach (var splitTable in splitTables)
            {
                //Set a place holder for the element being updated
                newSqlStatement = newSqlStatement.Replace("\"" + splitTable.TableName + "\"" + ".", "~" + splitTable.TableName + "~" + ".");
                // A quoted name not followed by a dot is a table reference; a null derived SQL
                // becomes "" here.
                newSqlStatement = newSqlStatement.Replace("\"" + splitTable.TableName + "\"", splitTable.GetDerivedTableSql() ?? "");
                // Unquoted names are replaced only when bounded by spaces or parentheses, and
                // every Replace here is case-sensitive.
                newSqlStatement = newSqlStatement.Replace(" " + splitTable.TableName + " ", " " + splitTable.GetDerivedTableSql() + " ");
                newSqlStatement = newSqlStatement.Replace("(" + splitTable.TableName + " ", "(" + splitTable.GetDerivedTableSql() + " ");
                newSqlStatement = newSqlStatement.Replace(" " + splitTable.TableName + ")", " " + splitTable.GetDerivedTableSql() + ")");
                //Revert the element being updated
                newSqlStatement = newSqlStatement.Replace("~" + splitTable.TableName + "~" + ".", "\"" + splitTable.TableName + "\"" + ".");
            }
            // The restore patterns include the padding spaces, so " ~LINEFEED~ " turns back into
            // "\n" while the spaces the tokens replaced are not put back.
            newSqlStatement = newSqlStatement.Replace(" ~CARRIAGERETURN~ ", "\r");
            newSqlStatement = newSqlStatement.Replace(" ~LINEFEED~ ", "\n");
            newSqlStatement = newSqlStatement.Replace(" ~TAB~ ", "\t");
            return newSqlStatement;
        }
        
        /// <summary>
        /// Splits the text on the separators. "UNION ALL" is listed first, so where both match the
        /// longer separator is taken and no " ALL" is left at the start of the next SELECT. The
        /// match is case-sensitive, so lower-case "union" does not split.
        /// </summary>
        private string[] GetSELECTStatementsFromSQLStatement(string SQLStatement)
        {
            return SQLStatement.Split(new string[] { "UNION ALL","UNION"}, StringSplitOptions.None).ToArray();
        }
        
        /// <summary>
        /// Creates the extractor from the VIP settings and stops with an error unless VIP Insight
        /// is running. It then registers one FENLEVIO.Table per distinct physical table, holding
        /// every field any SELECT needs from it under any alias.
        /// </summary>
        private Extractor CreateAndInitializeVIPDataExtractor(List<TABLESPECIFIER> lstWorkerDBTables, List<SELECTQuery> objSELQueries, List<SELECTStatementParts> selectStatementPartsList)
        {
            DebugInfo += "\r\n\r\nEncryption Enabled > " + UseEncryption;
            
            Extractor cache  = new Extractor(VIPDataPath, UseEncryption, EncryptionKey, VIPCompanyNumber);
            if (!cache.IsInsightsRunning())
            {
                throw new Exception("VIP Insight could not be found. Please ensure that the VIP Insight application is running.");
            }

            //GET TABLES AND FIELDS REQUIRED. REPLACE ALIAS WITH PHYSICAL FILE NAMES AND CREATE TABLES FOR EXTRACTION BASED ON THESE.
            var tablesAndFieldsDistinct = GetAllDistinctTablesAndTheirFieldsFromListOfTablesAndPossiblyAliasedTables(lstWorkerDBTables, objSELQueries, selectStatementPartsList);
            
            foreach (var tableAndFields in tablesAndFieldsDistinct)
            {
                var physicalTableName = tableAndFields.Item1;
                var tableFields = tableAndFields.Item2;

                var table = new FENLEVIO.Table(physicalTableName);

                foreach (var field in tableFields)
                {
                    table.Fields.Add(new FENLEVIO.Field(field));
                }
                cache.AddTable(table);
            }

            return cache;
        }

        /// <summary>
        /// Creates the worker database kind chosen in the constructor.
        /// </summary>
        private WorkerDB CreateWorkerDBInstance()
        {
            if (_useACCESSWorkerDB)
            {
                return new WorkerDB("ACCESS");
            }
            else
            {
                return new WorkerDB("SQLCE");
            }
        }

        /// <summary>
        /// Gets a list of distinct physical tables and fields that make up all tables and fields that are aliased or used more than
        /// once via an alias. This is used in case where a "self join" is  performed e.g. select * "CLIENTFILE" where SUB_CLIENT r0 join SUB_CLIENT r1 on r0.file_no = r1.file_no 
        /// and r1.file_no = r0.mbr_num and the fields would have to be extracted for both aliases and de-duplicated if necessary
        /// </summary>
        private List<Tuple<string,List<string>>> GetAllDistinctTablesAndTheirFieldsFromListOfTablesAndPossiblyAliasedTables(List<TABLESPECIFIER> tablesAndPossiblyAliasedTables, List<SELECTQuery> objSELQueries, List<SELECTStatementParts> selectStatementPartsList)
        {
            //first find distinct list of tables and fields, without considering alias and put in a dictionary using a case insenstive key for the physical table name
            Dictionary<string, Tuple<string, List<string>>> DistinctTablesDictionary = new Dictionary<string, Tuple<string, List<string>>>();
            // Every entry is visited, including repeats; repeats map to the same dictionary entry,
            // so their fields merge into one list.
            foreach (var tableOrAlias in tablesAndPossiblyAliasedTables)
            {
                // The scan starts at this entry's own index, so entries earlier in the list are
                // not checked again for it.
                var workDBTableInfoIndex = tablesAndPossiblyAliasedTables.IndexOf(tableOrAlias);
                var distinctTableKey = tableOrAlias.TableName.ToUpper();
                Tuple<string, List<string>> workDBTableInfo = null;
                // The key is upper-cased, so "Client" and "CLIENT" share one entry, and the
                // spelling seen first is kept as the physical table name.
                if (!DistinctTablesDictionary.TryGetValue(distinctTableKey, out workDBTableInfo))
                {
                    workDBTableInfo = new Tuple<string, List<string>>(tableOrAlias.TableName, new List<string>());
                    DistinctTablesDictionary.Add(distinctTableKey, workDBTableInfo);
               }

                while (workDBTableInfoIndex < tablesAndPossiblyAliasedTables.Count)
                {
                    var possibleTableOrAlias = tablesAndPossiblyAliasedTables[workDBTableInfoIndex];
                    // A later entry belongs to this table when its alias or its table name equals
                    // this entry's table name, case-insensitively.
                    if ((string.IsNullOrEmpty(possibleTableOrAlias.AliasName) ? "" : possibleTableOrAlias.AliasName).ToUpper() == tableOrAlias.TableName.ToUpper() || possibleTableOrAlias.TableName.ToUpper() == tableOrAlias.TableName.ToUpper())
                    {
                        // Walks the parsed queries and their parts in parallel by index; both
                        // lists come from the same loop in Execute.
                        for (int selectQueryIndex = 0; selectQueryIndex < objSELQueries.Count; selectQueryIndex++)
                        {
                            var sELQuery = objSELQueries[selectQueryIndex];
                            var statementParts = selectStatementPartsList[selectQueryIndex];

                            List<TABLEFIELDSPECIFIER> tableFields = null;
                            // A SELECT with * takes every schema column of the table, whatever the
                            // query references by name.
                            if (sELQuery.SELECT.ALLFIELDS != null) 
                            {
                                tableFields = GetAllTableFieldsFromSchema(GetTableNameIfAlias(statementParts, possibleTableOrAlias.TableName));
                            }
                            else
                            {
                                // Otherwise only the fields the query references are taken, looked
                                // up by alias when there is one and by table name when not.
                                tableFields = sELQuery.TableFieldsInvolved((string.IsNullOrEmpty(possibleTableOrAlias.AliasName) ? possibleTableOrAlias.TableName : possibleTableOrAlias.AliasName));                           
                            }

                            foreach (var tblfld in tableFields)
                            {
                                var fields = workDBTableInfo.Item2;

                                // Fields are deduplicated case-insensitively, keeping the first
                                // spelling: NAME then Name adds one field.
                                if (!fields.Select(field => field.ToUpper()).Any(fieldNameUpperCased => fieldNameUpperCased == tblfld.FieldName.ToUpper()))
                                {
                                    fields.Add(tblfld.FieldName);
                                }
                            }
                        }
                    }
                    workDBTableInfoIndex++;
                }
            }

            return DistinctTablesDictionary.Values.ToList();
        }
        
        /// <summary>
        /// Runs each non-empty Index string from the table hints as a statement against the worker
        /// database, in hint order; with no hints nothing runs.
        /// </summary>
        private void CreateAnyAdditionalTableIndexesDefinedInHints(WorkerDB objWorkerDB)
        {
            if (_hints != null)
            {
                var sql = "";
                foreach (WorkerTableHint tableHint in _hints.Tables)
                {
                    if (tableHint.AddIndexes != null)
                    {
                        foreach (AddIndexHint indexHint in tableHint.AddIndexes)
                        {
                            sql = indexHint.Index;
                            if (!string.IsNullOrEmpty(sql))
                            {
                                objWorkerDB.ExecuteNonQuery(sql);
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Creates one worker table per distinct table name. For each name it gathers the
        /// specifiers sharing it, builds the column list and row filter, reads the rows from the
        /// extractor or a source connection, and loads them into the worker database. Tables
        /// returned in split form are handed back through splitTables.
        /// </summary>
        private void CreateWorkerTables(List<TABLESPECIFIER> lstWorkerDBTables, List<SELECTQuery> objSELQueries,  fmProgress frm, WorkerDB objWorkerDB, Extractor vipDataExtractor,  out List<SplitTable> splitTables)
        {
            var tablesDone = new List<string>();
            splitTables = new List<SplitTable>();
            foreach (var tablename in lstWorkerDBTables)
            {
                var blnTableExists = false;
                // Case-insensitive check against names already loaded, so every alias of a table
                // shares one worker table.
                foreach (var tbldone in tablesDone)
                {
                    if (tbldone.ToUpper() == tablename.TableName.ToUpper())
                    {
                        blnTableExists = true;
                        break;
                    }
                }
                if (!blnTableExists)
                {
                    var fieldList = "";
                    List<string> lstFieldSpecifiers = new List<string>();
                    List<TABLESPECIFIER> fortables = new List<TABLESPECIFIER>();
                    // Scans from this entry onward for specifiers whose alias or name equals this
                    // table name; they become fortables for filtering, and their referenced fields
                    // feed the column list.
                    for (var i = lstWorkerDBTables.IndexOf(tablename); i < lstWorkerDBTables.Count; i++)
                    {
                        var tableSpecifier = lstWorkerDBTables[i];
                        if ((string.IsNullOrEmpty(tableSpecifier.AliasName) ? "" : tableSpecifier.AliasName).ToUpper() == tablename.TableName.ToUpper() || tableSpecifier.TableName.ToUpper() == tablename.TableName.ToUpper())
                        {
                            fortables.Add(tableSpecifier);

                            foreach (var objSELQuery in objSELQueries)
                            {
                                foreach (var tblfld in objSELQuery.TableFieldsInvolved((string.IsNullOrEmpty(tableSpecifier.AliasName) ? tableSpecifier.TableName : tableSpecifier.AliasName)))
                                {
                                    var fieldSpecifier = tblfld.ToString(TableFieldSpecifierUnAliasRenamer);
                                    // Duplicates are found by searching the comma-terminated list
                                    // for the specifier plus a comma, ignoring case. With
                                    // "A"."ID","A"."NAME" already listed, "A"."ID" is found and
                                    // skipped.
                                    if ((fieldList + ",").IndexOf(fieldSpecifier + ",", StringComparison.OrdinalIgnoreCase) < 0)
                                    {
                                        if (fieldList != "")
                                        {
                                            fieldList += ",";
                                        }
                                        fieldList += tblfld.ToString(TableFieldSpecifierUnAliasRenamer);
                                        lstFieldSpecifiers.Add(tblfld.FieldName);
                                    }
                                }
                            }
                        }
                    }

                    // If any SELECT selects *, the whole column list for this table becomes
                    // table.*.
                    foreach (var objSELQuery in objSELQueries)
                    {
                        if (objSELQuery.SELECT.ALLFIELDS != null)
                        {
                            fieldList = Utilities.WrapSQLTableOrField(tablename.TableName) + ".*";
                        }
                    }

                    var optimFilter = "";
                    var joinFilter = "";
                    // The filters of all SELECTs are ORed. If any SELECT needs all rows, no
                    // filter is applied.
                    var allRowsNeeded = false;
                    // The filters of the SELECTs are ORed: f1 and f2 give ((f1) OR (f2)). If any
                    // SELECT returns "" the table is read unfiltered.
                    foreach (var objSELQuery in objSELQueries)
                    {
                        var queryFilter = GetOptimizationFilter(fortables, objSELQuery);
                        if (queryFilter == "")
                        {
                            allRowsNeeded = true;
                        }
                        else
                        {
                            if (optimFilter != "")
                            {
                                optimFilter += "\r\n OR ";
                            }
                            optimFilter += "(" + queryFilter + ")";
                        }
                    }
                    optimFilter = (allRowsNeeded || optimFilter == "") ? "" : "(" + optimFilter + ")";

                    if (_hints != null)
                    {
                        var hintedExtraFilter = "";
                 
                        // Hint names match the table name exactly. The last matching hint decides
                        // AddFilter and AddJoin, and the hinted filter is ANDed onto the lifted
                        // filter.
                        foreach (var smth in _hints.Tables)
                        {
                            if (smth.Name == tablename.TableName)
                            {
                                if (smth.AddFilter != null)
                                {
                                    hintedExtraFilter = smth.AddFilter.Filter;
                                }
                                if (smth.AddJoin != null)
                                {
                                    joinFilter = smth.AddJoin.Join;
                                }
                            }
                        }

                        if (!string.IsNullOrEmpty(hintedExtraFilter))
                        {
                            if (optimFilter != "")
                            {
                                optimFilter += "\r\nAND ";
                            }
                            optimFilter += hintedExtraFilter;
                        }

                    }

                    if (optimFilter != "")
                    {
                        optimFilter = "\n WHERE " + optimFilter;
                    }

                    // With no referenced fields the whole table is read.
                    if (fieldList == "")
                    {
                        fieldList = Utilities.WrapSQLTableOrField(tablename.TableName) + ".*";
                    }

                    // The hinted join text is placed verbatim after the table name; with no hint
                    // only a trailing space follows.
                    var tableforworkerwithjoin = Utilities.WrapSQLTableOrField(tablename.TableName) + " " + joinFilter;
                    if (ODBCStyleJoin && !string.IsNullOrEmpty(joinFilter))
                    {
                        tableforworkerwithjoin = " {oj " + tableforworkerwithjoin + "} ";
                    }

                    // For example: select "CLIENT"."ID","CLIENT"."NAME" from CLIENT, then a line
                    // break, WHERE and the filter (the wrapping of the table name comes from
                    // Utilities.WrapSQLTableOrField).
                    var sqlForWorkerTable = "select " + fieldList + " from " + tableforworkerwithjoin + " " +
                                  optimFilter;


                    if (Interactive)
                    {
                        frm.UpdateDescription("Creating data cache [" + tablename.TableName + "]");
                    }

                    DebugInfo = DebugInfo + "\r\n\r\nPrepared SQL Statement for additional worker table [" + tablename.TableName + "]\r\n" + sqlForWorkerTable;
                    
                    DataTable dt;
                    // Supported tables come from the extractor's data and the generated SELECT is
                    // only logged; other tables run the SELECT against a source connection.
                    if (vipDataExtractor.IsTableSupported(tablename.TableName))
                    {
                        DebugInfo = DebugInfo + "\r\n\r\nTable [" + tablename.TableName + "] supported by VIP Extractor, retrieving data";
                        dt = vipDataExtractor.GetTable(tablename.TableName);
                    }
                    else
                    {
                        DebugInfo = DebugInfo + "\r\n\r\nTable [" + tablename.TableName + "] not supported by VIP Extractor, querying data via ODBC...";
                        if (string.IsNullOrEmpty(tablename.ConnectionID))
                        {
                            dt = (GetDataTable(SourceDataConnectionString,
                                                         sqlForWorkerTable));
                        }
                        else
                        {
                            // A ConnectionID selects a stored connection; Int32.Parse throws
                            // FormatException when it is not numeric.
                            dt = (GetDataTable(GetEvdaviaConnectionString(Int32.Parse(tablename.ConnectionID)),
                                                         sqlForWorkerTable));
                        }
                    }

                    if (Interactive)
                    {
                        frm.UpdateDescription("Creating data cache [" + tablename.TableName + "] - " + dt.Rows.Count + " rows");
                    }

                    DebugInfo += string.Format("\r\n\r\nCreating table {0} in worker database : {1} rows ", tablename.TableName, dt.Rows.Count); 
                    SplitTable table = null;
                    // The worker database may hand back a SplitTable describing how the table was
                    // stored; it is kept for the SQL rewrite in Execute.
                    objWorkerDB.CreateTableFromDataTable(dt, tablename.TableName, out table);
                    if(table != null)
                    {
                        splitTables.Add(table);
                    }
                    dt.Dispose();

                    // Cancellation is checked only after a table has been loaded. The COMException
                    // carries an HRESULT for COM callers, and Execute's catch deletes the worker
                    // database.
                    if (Interactive && frm.Cancelled)
                    {
                        throw new COMException("Cancelled", -1147121152);
                    }
                    tablesDone.Add(tablename.TableName);

                }
            }
        }
        
        private static void CallVIPApp(string Directory, string ACUFile)
        {
            Process vipEngineProcess = Process.Start(new ProcessStartInfo()
            {
                CreateNoWindow = true, UseShellExecute = false,
                FileName = Directory + @"\wrun32.exe",
                WorkingDirectory = Directory,
                WindowStyle = ProcessWindowStyle.Normal,                
                Arguments = "-s -c cblconfi " + ACUFile
            });
            try
            {
                
                while (!vipEngineProcess.HasExited)
                {
                    vipEngineProcess.WaitForExit();
                }
            }
            finally
            {
                if (vipEngineProcess != null)
                {
                    vipEngineProcess.Dispose();
                }
            }

        }

        private string CorrectTable(string tableName)
        {
            foreach (TABLESPECIFIER tableSpecifier in _tablesmergedinWORKERTABLE)
            {
                if(tableSpecifier.TableName.ToUpper() == tableName.ToUpper())
                {
                    break;
                }
            }

            return tableName;
        }

        private string CorrectField(TABLEFIELDSPECIFIER tblfld)
        {

            foreach (TABLESPECIFIER tableSpecifier in _tablesmergedinWORKERTABLE)
            {
                if (tableSpecifier.TableName.ToUpper() == tblfld.TableName.ToUpper())
                {
                    int index = _tablesmergedinWORKERTABLE.IndexOf(tableSpecifier);
                    break;
                }
            }
            return tblfld.FieldName;
        }

        public string Renamer(ISQLPatternEater tblfld)
        {
            if (tblfld.GetType() == typeof (TABLEFIELDSPECIFIER))
            {
                TABLEFIELDSPECIFIER fld = (TABLEFIELDSPECIFIER) tblfld;
                return CorrectTable(fld.TableName) + "." + CorrectField(fld);
            }
            if (tblfld.GetType() == typeof (Evdavia.UNISQL.SQL_Patterns.SELECTPatterns.ALLTABLEFIELDS))
            {
                Evdavia.UNISQL.SQL_Patterns.SELECTPatterns.ALLTABLEFIELDS fld =
                    (Evdavia.UNISQL.SQL_Patterns.SELECTPatterns.ALLTABLEFIELDS ) tblfld;
                return CorrectTable(fld.TableName) + ".*";
            }
            return tblfld.ToString();
        }

        private DataTable GetNewDataTableFrom2DataTables(DataTable table1, DataTable table2)
        {
            DataTable newTable = new DataTable();
            newTable.TableName = "WORKERTABLE";
            foreach (DataColumn column in table1.Columns)
            {
                DataColumn newColumn = new DataColumn(column.ColumnName, column.DataType);
                newTable.Columns.Add(newColumn);
            }
            foreach (DataColumn column in table2.Columns)
            {
                string name = "";
                foreach (DataColumn column2 in table1.Columns)
                {
                    if (column.ColumnName.ToUpper() == column2.ColumnName.ToUpper())
                    {
                        name = table2.TableName + "_";
                    }
                }

                DataColumn newColumn = new DataColumn(name + column.ColumnName, column.DataType);
                newTable.Columns.Add(newColumn);
            }
            return newTable;
        }

        private DataRow GetNewDataRowFromMergedTable(DataTable mergedTable, DataRow row1, DataRow row2)
        {
            DataRow drow = mergedTable.NewRow();
            int fieldstart = -1;
            for (int i = 0; i < row1.Table.Columns.Count; i++)
            {
                drow[i] = row1[i];
                fieldstart++;
            }
            for (int i = 0; i < row2.Table.Columns.Count; i++)
            {
                drow[i + fieldstart + 1] = row2[i];
            }
            return drow;
        }

        /// <summary>
        /// The "as" cast yields null when the worker database returns something other than an
        /// ADODB.Recordset.
        /// </summary>
        private object ExecuteAgainstWorkerDBAndGetADODBRecordset(WorkerDB wdb, string SQLStatement)
        {
            DebugInfo += "\r\nExecuting query against worker db (ADODB): \r\n\r\n" + SQLStatement;
            return wdb.ExecuteADODBQuery(SQLStatement) as ADODB.Recordset;
        }

        /// <summary>
        /// Runs the rewritten statement on the worker database and strips a numeric prefix from the
        /// returned column names, so "1_NAME" becomes "NAME".
        /// </summary>
        private DataTable ExecuteAgainstWorkerDB(WorkerDB wdb,string SQLStatement)
        {
            

            DataTable result = wdb.ExecuteQuery(SQLStatement);

            //change the columns:
            foreach (DataColumn col in result.Columns)
            {
                // Tries the prefixes "0_" to "99_" and stops once a prefix is longer than the
                // name; for "ID", the loop ends at "10_".
                for (int i = 0; i < 100; i++)
                {
                    string prefix1 = i.ToString() + "_";

                    if (prefix1.Length > col.ColumnName.Length)
                    {
                        break;
                    }


                    // The first prefix that matches is stripped and no later prefix is tried for
                    // that column.
                    if (prefix1 == col.ColumnName.Substring(0, prefix1.Length))
                    {
                       string newname = col.ColumnName.Substring(prefix1.Length);
                       // Renaming to a name the table already has throws. The suffixes 0 to 99 are
                       // then tried, so a second NAME becomes NAME0; if every attempt fails the
                       // column keeps its prefixed name.
                       try
                       {
                           col.ColumnName = newname;
                           break;
                       }
                       catch
                       {
                           for (int j = 0; j < 100; j++)
                           {
                               try
                               {
                                   col.ColumnName = newname + j.ToString();
                                   break;
                               }
                               catch
                               {
                               }
                               
                           }
                           break;
                       }
                       
                    }
                }
            }
            return result;
        }

        private void GetNativeQueryParts()
        {
        }

        /// <summary>
        /// The six clause pattern lists PatternParser produced for one SELECT, kept next to the
        /// SELECTQuery built from them.
        /// </summary>
        private struct SELECTStatementParts
        {
            public List<ISQLPatternEater> SELECTparts;
            public List<ISQLPatternEater> FROMparts;
            public List<ISQLPatternEater> WHEREparts;
            public List<ISQLPatternEater> GROUPBYparts;
            public List<ISQLPatternEater> HAVINGparts;
            public List<ISQLPatternEater> ORDERBYparts;
        }
    }
}

/*
 * Runs a SQL SELECT statement by splitting the work between the source database and a local worker
 * database. Execute removes optional hint and interactive tags, tokenises and pattern-parses the
 * text into clause lists, then walks the FROM list to pick a leading run of tables that one native
 * query can fetch together into a table named WORKERTABLE. The worker query reaches those columns
 * through a prefix holding each table's position in that run. Every remaining FROM table is
 * fetched by its own query, narrowed where possible by literal conditions taken from WHERE and ON
 * clauses, and loaded beside it. The whole query is then rewritten through the Renamer callbacks
 * and run against the worker database, returning a DataTable with the prefixes stripped or an
 * ADODB recordset. The helpers read fields that Execute fills in a fixed order, so they only give
 * meaningful results during an Execute call.
 */
using System;
using System.Collections.Generic;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Token_Types.Literals;
using SQL_Planner.SQL_Patterns;
using ADODB;
using System.IO;
using System.Data;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using SQL_Planner.SQL_Patterns.AGGREGATEPatterns;
using SQL_Planner.SQL_Token_Types.Keywords;
using SQL_Planner.SQL_Patterns._1Arg_Functions;
using SQL_Planner.SQL_Token_Types;
using System.Diagnostics;
using FENVELIN;
using System.Windows.Forms;
using Evdavia.UNISQL;
using Evdavia.UNISQL.SQL_Patterns.ComplexPatterns;
using Evdavia.UNISQL.SQL_Patterns.SELECTPatterns;
using Evdavia.UNISQL.Interfaces;
using Evdavia.UNISQL.Hints;
using System.Xml.Serialization;
using Evdavia.UNISQL.GUI;
using Evdavia.UNISQL.SQL_Patterns.DatabasePatterns;

namespace SQL_Planner.SQL_Execution
{
    /// <summary>
    /// Exposed to COM; a cancelled interactive run reaches COM callers as a COMException with a
    /// fixed HRESULT.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(true)]
    public class SQLExecuter
    {


        /// <summary>
        /// Statement text after hint and property tags are removed; GetSQLPatterns reads it, so
        /// Execute sets it before parsing.
        /// </summary>
        string _SQLStatement;
        /// <summary>
        /// Fixed at construction; picks the ACCESS worker database over SQLCE and decides how TOP
        /// is written in the worker query.
        /// </summary>
        bool _useACCESSWorkerDB;
        public string DebugTokens { get; set; }
        public string DebugPatterns { get; set; }
        /// <summary>
        /// Accumulates timings and generated SQL across calls; nothing in this class clears it.
        /// </summary>
        public string DebugInfo { get; set; }

        /// <summary>
        /// When false, the worker database is deleted after a successful run; after a failure it is
        /// deleted regardless of this flag.
        /// </summary>
        public bool KeepWorkerDBAlive { get; set; }
        /// <summary>
        /// Skips the worker database: fetched tables are only kept in a local list, no worker query
        /// runs, and Execute returns null.
        /// </summary>
        public bool ExecuteInMemory { get; set; }
        /// <summary>
        /// Shows a progress form and checks its Cancelled flag after each table load; a
        /// uqeproperty_interactive tag in the statement can switch it.
        /// </summary>
        public bool Interactive { get; set; }
        /// <summary>
        /// When true, GetOptimizationFilter returns an empty string, so the native queries read
        /// whole tables with no added filters.
        /// </summary>
        public bool NoIntelligentFiltering { get; set; }
        public bool NoIntelligentIndexing { get; set; }
        /// <summary>
        /// The constructor sets -1, meaning unset; Execute then copies NumberOfLeftJoinsSupported
        /// into it. A value of 8 stops LEFT and RIGHT joins from being merged into the worker
        /// table.
        /// </summary>
        public int EvdaviaSQLStandardID { get; set; } 

        /// <summary>
        /// Clause lists from the pattern parser; GetSQLPatterns replaces all six on each call, and
        /// later steps index _FROMparts by position.
        /// </summary>
        List<ISQLPatternEater> _SELECTparts;
        List<ISQLPatternEater> _FROMparts;
        List<ISQLPatternEater> _WHEREparts;
        List<ISQLPatternEater> _GROUPBYparts;
        List<ISQLPatternEater> _HAVINGparts;
        List<ISQLPatternEater> _ORDERBYparts;
        /// <summary>
        /// Tables fetched together by the single native query that becomes WORKERTABLE; a table's
        /// index in this list is the number CorrectField puts in front of its column names.
        /// </summary>
        List<TABLESPECIFIER> _tablesmergedinWORKERTABLE;
        /// <summary>
        /// FROM tables after the worker-table run. TableFieldSpecifierUnAliasRenamer resolves
        /// aliases only against this list, and Execute assigns it only after the worker-table query
        /// has been built.
        /// </summary>
        List<TABLESPECIFIER> _lstWorkerDBTables;

        /// <summary>
        /// Parsed from a &lt;hints&gt; block; only replaced when a later statement carries such a
        /// block, so it otherwise persists between calls on one instance.
        /// </summary>
        Hints _hints;



        /// <summary>
        /// Built by Execute; GetWorkerDBSQLQuery reads its SELECT, GROUPBY, HAVING and ORDERBY
        /// parts, so it must be set before that runs.
        /// </summary>
        public SELECTQuery SQLQuery { get; set; }
        /// <summary>
        /// Only read when EvdaviaSQLStandardID is still negative, as the value it takes.
        /// </summary>
        public long NumberOfLeftJoinsSupported { get; set; }
        /// <summary>
        /// Connection for the native queries unless the first table carries a ConnectionID; also
        /// used for most schema lookups.
        /// </summary>
        public string SourceDataConnectionString { get; set; }

        /// <summary>
        /// Passed to the FROM clause renderer, and wraps hint-supplied joins in {oj ...} escapes.
        /// </summary>
        public bool ODBCStyleJoin { get; set; }

        /// <summary>
        /// Returns an ADODB recordset instead of a DataTable, and changes how errors are rethrown
        /// by Execute.
        /// </summary>
        public bool ReturnADODBRecordset { get; set; }


        /// <summary>
        /// Token list from the most recent GetSQLPatterns call.
        /// </summary>
        public List<ISQLEater> Tokens { get; set; }


        /// <summary>
        /// "ONE" selects TokenScanner; any other value, including this default, selects
        /// TokenScanner2. A hint can override it, and the override stays for later calls on the
        /// same instance.
        /// </summary>
        string _parserversiontouse = "CURRENT";

        /// <summary>
        /// Both worker-table lists start empty, and EvdaviaSQLStandardID starts at -1 so Execute
        /// derives it unless the caller sets it first.
        /// </summary>
        public SQLExecuter(string sourceDataConnectionString, bool useACCESSWorkerDB)
        {
            this.SourceDataConnectionString = sourceDataConnectionString;
            this._tablesmergedinWORKERTABLE = new List<TABLESPECIFIER>();
            this._useACCESSWorkerDB = useACCESSWorkerDB;
            this._lstWorkerDBTables = new List<TABLESPECIFIER>();
            EvdaviaSQLStandardID = -1;
        }

        /// <summary>
        /// Tokenises _SQLStatement and pattern-parses the tokens into the six clause lists,
        /// appending both timings to DebugInfo. The scanner is held as object and its Parse is
        /// invoked through reflection, so either scanner only needs a public Parse taking the
        /// statement string and returning a List&lt;ISQLEater&gt;; an exception thrown inside Parse
        /// arrives wrapped in a TargetInvocationException, which Execute unwraps for DataTable
        /// callers.
        /// </summary>
        void GetSQLPatterns()
        {
            Stopwatch _sw = new Stopwatch();

            object lt;
            // The comparison is exact and case-sensitive, so "one" selects the second scanner.
            if (this._parserversiontouse == "ONE")
                lt = new TokenScanner();
            else
                lt = new Evdavia.UNISQL.TokenScanner2();

            PatternParser pp = new PatternParser(_SQLStatement);


            // SQL TOKEN SCANNING
            _sw.Start();

            object res = lt.GetType().InvokeMember("Parse", System.Reflection.BindingFlags.InvokeMethod, null, lt, new object[] { _SQLStatement });
            List<ISQLEater> tokens = (List<ISQLEater>)res;
            Tokens = tokens;
            _sw.Stop();
            DebugInfo += "\r\n\r\nTokenization -> " + _sw.Elapsed.ToString() + "\r\n";
            // Reset so the parse timing below starts from zero instead of adding to the
            // tokenisation time.
            _sw.Reset();

            // SQL PATTERN PARSING
            _sw.Start();
            pp.Parse(tokens);
            _sw.Stop();
            DebugInfo += "Pattern parse -> " + _sw.Elapsed.ToString() + "\r\n\r\n";

            this.DebugPatterns = " ";

            // These lists feed the FROM breakup, the filter builders and GetWorkerDBSQLQuery, and
            // are passed to the SELECTQuery constructor in Execute.
            this._SELECTparts = pp.SELECT;
            this._FROMparts = pp.FROM;
            this._WHEREparts = pp.WHERE;
            this._GROUPBYparts = pp.GROUPBY;
            this._HAVINGparts = pp.HAVING;
            this._ORDERBYparts = pp.ORDERBY;
        }

        /// <summary>
        /// Returns one TABLEFIELDSPECIFIER per column name that the schema lookup reports for
        /// tableName on the given connection, in the order the lookup yields them; null or empty
        /// names are skipped. The name must be a real table name, so callers resolve aliases first.
        /// </summary>
        List<TABLEFIELDSPECIFIER> GetAllTableFieldsFromSchema(string tableName, string connectionString)
        {
            List<TABLEFIELDSPECIFIER> lst = new List<TABLEFIELDSPECIFIER>();

            FENVELIN.CData cd = new FENVELIN.CData(connectionString);

            foreach (string fldname in cd.GetSchema_TableFields(tableName))
            {
                if (!string.IsNullOrEmpty(fldname))
                {
                    TABLEFIELDSPECIFIER tfs = new TABLEFIELDSPECIFIER();
                    tfs.TableName = tableName;
                    tfs.FieldName = fldname;
                    lst.Add(tfs);
                }
            }

            return lst;
        }

        string GetEvdaviaConnectionString(int connectionID)
        {
            // get app path

            string sApppath = "";
            // Splitting on both the CR and LF characters with empty entries removed treats CRLF
            // and bare LF line endings alike.
            foreach (string record in System.IO.File.ReadAllText(@"c:\evdavia60\evdavia.ini").Split("\r\n".ToCharArray(), StringSplitOptions.RemoveEmptyEntries))
            {
                if (record.ToUpper().StartsWith("CONN="))
                {
                    // 5 is the length of "CONN=", so a line CONN=X yields the path X.
                    sApppath = record.Substring(5);
                    break;
                }
            }

            string connstr = "";

            if (sApppath != "")
            {
                CData cd = new CData("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + sApppath + ";Jet OLEDB:Database Password=<DATABASE_PASSWORD>;");
                DataTable dt = cd.GetDataTable("select * from connection_info where id = " + connectionID);


                // The template is the format column of the connection_type row named by the
                // record's connection_type_id; the replacements below fill it in.
                connstr = cd.ExecuteScalar("select format from connection_type where id = " + dt.Rows[0]["connection_type_id"].ToString()).ToString();

                connstr = connstr.Replace("%SERVER%", dt.Rows[0]["server"].ToString());
                connstr = connstr.Replace("%CAT%", dt.Rows[0]["catalog"].ToString());
                connstr = connstr.Replace("%UID%", dt.Rows[0]["uid"].ToString());
                string sDecryptPWD = dt.Rows[0]["pwd"].ToString();
                if (!string.IsNullOrEmpty(sDecryptPWD))
                {
                    sDecryptPWD = "<CONNECTION_PASSWORD>";
                }
                connstr = connstr.Replace("%PWD%", sDecryptPWD);
                connstr = connstr.Replace("@APPPATH@", @"c:\evdavia60");
            }
            return connstr;
        }

        public List<TABLEFIELDSPECIFIER> GetFieldEquivalentsFromJoins(TABLEFIELDSPECIFIER tblfld)
        {
            return null;
        }

        /// <summary>
        /// Maps an alias to its table name by scanning FROM for the first FIRSTTABLE or join whose
        /// alias matches exactly, case included. A name with no match, such as a real table name,
        /// comes back unchanged: with FROM Orders o, "o" gives Orders and "Orders" gives Orders.
        /// </summary>
        string GetTableNameIfAlias(string possibleALIAS)
        {
            string origTablename = possibleALIAS;
            foreach (ISQLPatternEater itm in this._FROMparts)
            {
                if (itm.GetType() == typeof(FIRSTTABLE))
                {
                    if ((itm as FIRSTTABLE).Table.AliasName == possibleALIAS)
                    {
                        origTablename = (itm as FIRSTTABLE).Table.TableName;
                        break;
                    }
                }
                else if (itm is IJOIN)
                {
                    if ((itm as IJOIN).Table.AliasName == possibleALIAS)
                    {
                        origTablename = (itm as IJOIN).Table.TableName;
                        break;
                    }
                }

            }

            return origTablename;
        }

        /// <summary>
        /// For each table.* item in SELECT, resolves its alias and loads the table's full column
        /// list from the source connection into FieldsInvolved. Execute calls it after
        /// GetSQLPatterns and before building the SELECTQuery.
        /// </summary>
        void FillFieldsInvolvedForAnyALLFIELDs()
        {
            foreach (ISQLPatternEater tok in this._SELECTparts)
            {
                // Only exact ALLTABLEFIELDS items are filled; a bare * is the separate ALLFIELDS
                // type and is handled during the FROM breakup.
                if (tok.GetType() == typeof(ALLTABLEFIELDS))
                {
                    ALLTABLEFIELDS allflds = tok as ALLTABLEFIELDS;
                    allflds.FieldsInvolved = this.GetAllTableFieldsFromSchema(this.GetTableNameIfAlias(allflds.TableName), this.SourceDataConnectionString);
                }
            }
        }

        /// <summary>
        /// Renamer for SQL sent to the source database. A field whose table part matches,
        /// case-insensitively, the alias of a table in _lstWorkerDBTables is rewritten with the
        /// quoted real table name, so c.Name with Customers aliased c becomes "Customers"."Name";
        /// the first matching alias wins. Any other field, and any non-field item, renders with its
        /// own ToString.
        /// </summary>
        public string TableFieldSpecifierUnAliasRenamer(ISQLPatternEater tblfld)
        {
            if (tblfld.GetType() == typeof(TABLEFIELDSPECIFIER))
            {
                TABLEFIELDSPECIFIER tf = (TABLEFIELDSPECIFIER)tblfld;
                string orig = tf.ToString();
                foreach (TABLESPECIFIER _tbl in this._lstWorkerDBTables)
                {
                    // Tables without an alias are skipped, so a field already qualified by its
                    // table name keeps its default rendering.
                    if (!string.IsNullOrEmpty(_tbl.AliasName))
                    {
                        if (tf.TableName.ToUpper() == _tbl.AliasName.ToUpper())
                        {
                            orig = "\"" + _tbl.TableName + "\"." + "\"" + tf.FieldName + "\"";
                            break;
                        }
                    }
                }
                return orig;
            }
            else
                return tblfld.ToString();
        }

        /// <summary>
        /// Counts FROM tables whose TableName equals tableName exactly; true when the table appears
        /// twice or more, as in a self-join under two aliases.
        /// </summary>
        private bool IsTableAliasedUsedMoreThanOnceViaALIAS(string tableName, SELECTQuery fullSQLQuery)
        {
            int i = 0;
            foreach (TABLESPECIFIER tf in fullSQLQuery.FROM.Tables)
            {
                if (tf.TableName == tableName)
                {
                    i++;
                }
            }
            return i > 1;
        }

        /// <summary>
        /// Builds the part of one condition container that a native query for fortables may carry,
        /// joined with AND and wrapped in parentheses, or "" when nothing qualifies. A condition
        /// qualifies when one side is a field of a listed table, matched by name or alias without
        /// regard to case, that table occurs only once in FROM, and the other side is a string,
        /// number, date or timestamp literal. Nested containers are handled recursively. Example:
        /// o.Qty &gt; 5 AND o.Code = c.Code with Orders aliased o keeps only the Qty comparison,
        /// because the second condition has fields on both sides.
        /// </summary>
        string GetConditionContainerAvailbleFilter(List<TABLESPECIFIER> fortables, CONDITIONCONTAINER condcont, SELECTQuery fullSQLQuery)
        {
            string conds = "";
            // Despite its name, this flag means discard: once an OR at this level sets it, the
            // whole result becomes "".
            bool allowed = false;

            foreach (object itmCond in condcont.Parts)
            {
                if (itmCond is IBooleanOperator)
                {
                    // Any OR at this level drops everything, since keeping some branches of an OR
                    // would remove rows that another branch accepts. Only this level counts; an OR
                    // inside a nested container empties just that container's result.
                    if (itmCond.GetType() == typeof(OR))
                    {
                        allowed = true;
                        break;
                    }
                }
                else if (itmCond.GetType() == typeof(CONDITION))
                {
                    CONDITION cond = itmCond as CONDITION;
                    if (cond.LHS.GetType() == typeof(TABLEFIELDSPECIFIER))
                    {
                        TABLEFIELDSPECIFIER tf = cond.LHS as TABLEFIELDSPECIFIER;
                        bool lhscontained = false;
                        foreach (TABLESPECIFIER t in fortables)
                        {
                            if (tf.TableName.ToUpper() == t.TableName.ToUpper())
                            {
                                lhscontained = true;

                                // A table listed more than once in FROM is left out, because a
                                // filter written for one alias would also narrow the rows read for
                                // the other alias.
                                lhscontained = lhscontained && !IsTableAliasedUsedMoreThanOnceViaALIAS(t.TableName, fullSQLQuery);

                                break;
                            }
                            else if (!string.IsNullOrEmpty(t.AliasName) && (tf.TableName.ToUpper() == t.AliasName.ToUpper()))
                            {
                                lhscontained = true;
                                lhscontained = lhscontained && !IsTableAliasedUsedMoreThanOnceViaALIAS(t.TableName, fullSQLQuery);
                                break;
                            }
                        }

                        if (lhscontained)
                        {
                            // Only literal right-hand sides are taken, so the pushed condition
                            // refers to nothing but this table's own columns.
                            if (
                                cond.RHS.GetType() == typeof(SingleQuoteStringLiteral) ||
                                cond.RHS.GetType() == typeof(NumberLiteral) ||
                                cond.RHS.GetType() == typeof(ODBCDateLiteral) ||
                                cond.RHS.GetType() == typeof(ODBCTimestampLiteral) ||
                                cond.RHS.GetType() == typeof(ACCESSDateLiteral)
                                )
                            {
                                if (conds != "")
                                {
                                    conds += "\r\n AND ";
                                }

                                // Rendered through TableFieldSpecifierUnAliasRenamer, so aliases
                                // it can resolve against _lstWorkerDBTables become quoted real
                                // table names.
                                conds += cond.ToString(new Utilities.Renamer(this.TableFieldSpecifierUnAliasRenamer), false, false);
                            }
                        }
                    }

                    // Mirror case with the field on the right and the literal on the left, as in 5
                    // < o.Qty. A condition with fields on both sides passes neither literal test
                    // and is never added.
                    if (cond.RHS.GetType() == typeof(TABLEFIELDSPECIFIER))
                    {
                        TABLEFIELDSPECIFIER tf = cond.RHS as TABLEFIELDSPECIFIER;
                        bool rhscontained = false;
                        foreach (TABLESPECIFIER t in fortables)
                        {
                            if (tf.TableName.ToUpper() == t.TableName.ToUpper())
                            {
                                rhscontained = true;
                                rhscontained = rhscontained && !IsTableAliasedUsedMoreThanOnceViaALIAS(t.TableName, fullSQLQuery);
                                break;
                            }
                            else if (!string.IsNullOrEmpty(t.AliasName) && (tf.TableName.ToUpper() == t.AliasName.ToUpper()))
                            {
                                rhscontained = true;
                                rhscontained = rhscontained && !IsTableAliasedUsedMoreThanOnceViaALIAS(t.TableName, fullSQLQuery);
                                break;
                            }
                        }

                        if (rhscontained)
                        {
                            if (
                                cond.LHS.GetType() == typeof(SingleQuoteStringLiteral) ||
                                cond.LHS.GetType() == typeof(NumberLiteral) ||
                                cond.LHS.GetType() == typeof(ODBCDateLiteral) ||
                                cond.LHS.GetType() == typeof(ODBCTimestampLiteral) ||
                                cond.LHS.GetType() == typeof(ACCESSDateLiteral)
                            )
                            {
                                if (conds != "")
                                {
                                    conds += "\r\n AND ";
                                }
                                conds += cond.ToString(new Utilities.Renamer(this.TableFieldSpecifierUnAliasRenamer), false, false);
                            }
                        }
                    }
                }
                else if (itmCond.GetType() == typeof(CONDITIONCONTAINER))
                {
                    // The nested result is already parenthesised, or "" when that container holds
                    // an OR or nothing qualifies.
                    string s = this.GetConditionContainerAvailbleFilter(fortables, (itmCond as CONDITIONCONTAINER), fullSQLQuery);
                    if (s != "")
                    {
                        if (conds != "")
                        {
                            conds += "\r\nAND ";
                        }
                        conds += s;
                    }
                }
            }

            if (allowed)
            {
                conds = "";
            }

            if (conds != "")
            {
                // The parentheses keep this AND group whole when GetOptimizationFilter joins
                // several results with OR.
                conds = "(" + conds + ")";
            }

            return conds;
        }

        /// <summary>
        /// Returns the filter text that a native query for fortables may carry, or "" when
        /// NoIntelligentFiltering is set or nothing qualifies. Filters from join ON containers are
        /// combined with OR and parenthesised, filters from top-level WHERE containers are combined
        /// with AND, and the two groups are joined with AND. Example: one ON filter (A) and WHERE
        /// filters (B) and (C) give ((A)) AND (B) AND (C), with line breaks between the parts.
        /// </summary>
        string GetOptimizationFilter(List<TABLESPECIFIER> fortables, SELECTQuery fullSQLQuery)
        {
            // create conditions comprising those relevant to worker table
            string conditions = "";
            string joinconditions = "";
            string whereconditions = "";

            if (this.NoIntelligentFiltering)
                return "";

            foreach (ISQLPatternEater itm in fullSQLQuery.FROM.Items)
            {
                // Only joins whose JoinConditions is null are examined, and their
                // JoinConditionContainer supplies the filter.
                if (itm is IJOIN && (itm as IJOIN).JoinConditions == null)
                {
                    // The ON clause of a LEFT JOIN only narrows the joined table read on its own,
                    // that of a RIGHT JOIN only the other tables. The preserved table keeps all of
                    // its rows, and a join read in the same native query keeps its ON clause there.
                    if ((itm is LEFTJOIN && !fortables.TrueForAll(tbl => tbl.TableName.ToUpper() == (itm as IJOIN).Table.TableName.ToUpper()))
                        || (itm is RIGHTJOIN && fortables.Exists(tbl => tbl.TableName.ToUpper() == (itm as IJOIN).Table.TableName.ToUpper())))
                        continue;
                    CONDITIONCONTAINER cc = (itm as IJOIN).JoinConditionContainer;
                    string s = GetConditionContainerAvailbleFilter(fortables, cc, fullSQLQuery);
                    if (s != "")
                    {
                        if (joinconditions != "")
                        {
                            joinconditions += "\r\n OR ";
                        }
                        joinconditions += s;
                    }
                }
            }

            if (!string.IsNullOrEmpty(joinconditions))
            {
                joinconditions = "(" + joinconditions + ")";
            }

            // Only CONDITIONCONTAINER items at the top level of WHERE are used; a bare CONDITION
            // there adds nothing. A top-level OR discards everything gathered so far and ends the
            // scan, since rows rejected by one side of an OR may still be accepted by the other.
            foreach (ISQLPatternEater itm in fullSQLQuery.WHERE.Items)
            {
                if (itm is IBooleanOperator)
                {
                    if (itm.GetType() == typeof(OR))
                    {
                        whereconditions = "";
                        break;
                    }

                }
                else if (itm.GetType() == typeof(CONDITIONCONTAINER))
                {
                    CONDITIONCONTAINER cc = (itm as CONDITIONCONTAINER);
                    string s = GetConditionContainerAvailbleFilter(fortables, cc, fullSQLQuery);
                    if (s != "")
                    {
                        if (whereconditions != "")
                        {
                            whereconditions += "\r\n AND ";
                        }
                        whereconditions += s;
                    }
                }
            }

            // join intersections

            conditions = joinconditions;

            if (conditions != "" && whereconditions != "")
            {
                conditions += "\r\nAND ";
            }
            conditions += whereconditions;


            return conditions;
        }

        /// <summary>
        /// Runs SQL on connString and returns the rows in a new DataTable. Opening is tried with
        /// ODBC, then OLE DB, then SqlClient; a failure to build or open each connection falls
        /// through to the next, and only the SqlClient error reaches the caller. The adapter of the
        /// provider that opened is used for the fill, and the connection is closed after a
        /// successful fill.
        /// </summary>
        private DataTable GetDataTable(string connString, string SQL)
        {
            System.Data.Common.DbConnection conn = null;
            System.Data.Common.DbDataAdapter dda = null;
            System.Data.Common.DbCommand cmd = null;

            DataTable dt = new DataTable();
            try
            {
                System.Data.Odbc.OdbcConnection cn = new System.Data.Odbc.OdbcConnection(connString);
                // The 120-second connection timeout is set only for the ODBC attempt.
                cn.ConnectionTimeout = 120;
                cn.Open();
                conn = cn;

                dda = new System.Data.Odbc.OdbcDataAdapter();
            }
            catch
            {
                try
                {
                    System.Data.OleDb.OleDbConnection cn = new System.Data.OleDb.OleDbConnection(connString);
                    cn.Open();
                    conn = cn;

                    dda = new System.Data.OleDb.OleDbDataAdapter();

                }
                catch
                {
                    try
                    {
                        System.Data.SqlClient.SqlConnection cn = new System.Data.SqlClient.SqlConnection(connString);
                        cn.Open();
                        conn = cn;

                        dda = new System.Data.SqlClient.SqlDataAdapter();

                    }
                    catch
                    {
                        throw;
                    }
                }
            }

            cmd = conn.CreateCommand();
            cmd.CommandTimeout = 1200; // 20 minutes
            cmd.CommandText = SQL;
            dda.SelectCommand = cmd;
            // With AcceptChangesDuringFill off, the loaded rows keep the Added row state instead
            // of Unchanged.
            dda.AcceptChangesDuringFill = false;
            dda.FillLoadOption = LoadOption.OverwriteChanges; // SQLITE REQUIRED
            // BeginLoadData suspends notifications, index maintenance and constraints during the
            // fill, and EndLoadData restores them.
            dt.BeginLoadData();
            dda.Fill(dt);
            dt.EndLoadData();

            dda.Dispose();
            cmd.Dispose();
            conn.Close();
            return dt;

        }

        /// <summary>
        /// Entry point. It strips the tags, parses, builds and runs the native query for the
        /// worker-table run, loads each remaining FROM table, applies index hints and then runs the
        /// rewritten query against the worker database. It returns a DataTable, an ADODB Recordset
        /// when ReturnADODBRecordset is set, or null when ExecuteInMemory is set. On any failure
        /// the worker database is deleted with retries, the progress form is closed and the error
        /// is rethrown in a form chosen by ReturnADODBRecordset.
        /// </summary>
        public object Execute(string SQLStatement)
        {

            // hint parsing

            if (SQLStatement.IndexOf("<hints>") >= 0)
            {
                // do the parsing...
                try
                {
                    // Only the first <hints> and </hints> are used. TrimmedSQL drops the block
                    // including the 8-character closing tag, and TrimmedHint keeps it from
                    // "<hints>" to the end of "</hints>", length iEnd + 8 - iStart. Example: in
                    // "SELECT 1 <hints>x</hints>" iStart is 9 and iEnd is 17, so the hint is the
                    // 16 characters "<hints>x</hints>" and TrimmedSQL is "SELECT 1 ".
                    int iStart = SQLStatement.IndexOf("<hints>");
                    int iEnd = SQLStatement.IndexOf("</hints>");

                    string TrimmedSQL = SQLStatement.Substring(0, iStart) + SQLStatement.Substring(iEnd + 8);

                    string TrimmedHint = SQLStatement.Substring(iStart, (iEnd + 7) - iStart + 1);



                    XmlSerializer xs = new XmlSerializer(typeof(Hints));
                    StringReader str = new StringReader(TrimmedHint);
                    System.Xml.XmlReaderSettings xrs = new System.Xml.XmlReaderSettings();
                    // DTD processing is prohibited and no resolver is set, so the reader does not
                    // load external entities or documents.
                    xrs.DtdProcessing = System.Xml.DtdProcessing.Prohibit;
                    xrs.XmlResolver = null;
                    Hints hints = (Hints)xs.Deserialize(System.Xml.XmlReader.Create(str, xrs));
                    this._hints = hints;

                    // A non-empty version replaces _parserversiontouse for this call and for later
                    // calls on the same instance.
                    if (hints.UseParserVersion != null)
                    {
                        if (!string.IsNullOrEmpty(hints.UseParserVersion.Version))
                        {
                            // this will over ride parser / tokenizer version
                            this._parserversiontouse = hints.UseParserVersion.Version;
                        }
                    }



                    SQLStatement = TrimmedSQL;
                }
                catch (Exception e)
                {
                    // Any failure in this block, malformed XML included, becomes a plain Exception
                    // carrying only the original message; the original exception is not attached
                    // as inner.
                    throw new Exception("Error processing hints - please ensure that hints format is correct\r\n\r\nError: " + e.Message);
                }
            }


            if (SQLStatement.IndexOf("<uqeproperty_interactive>") >= 0)
            {
                // do the parsing...
                try
                {
                    // Same extraction for the interactive property, run after the hints block has
                    // been removed; 26 is the length of the closing tag. Only TRUE or FALSE in any
                    // case change Interactive, and other text leaves it as it was, so a tag
                    // containing true sets it on.
                    int iStart = SQLStatement.IndexOf("<uqeproperty_interactive>");
                    int iEnd = SQLStatement.IndexOf("</uqeproperty_interactive>");

                    string TrimmedSQL = SQLStatement.Substring(0, iStart) + SQLStatement.Substring(iEnd + 26);
                    string punterinteractive = SQLStatement.Substring(iStart, (iEnd + 25) - iStart + 1);

                    punterinteractive = punterinteractive.Replace("<uqeproperty_interactive>", "");
                    punterinteractive = punterinteractive.Replace("</uqeproperty_interactive>", "");

                    if (!string.IsNullOrEmpty(punterinteractive))
                    {
                        if (punterinteractive.ToUpper() == "TRUE")
                        {
                            this.Interactive = true;
                        }

                        if (punterinteractive.ToUpper() == "FALSE")
                        {
                            this.Interactive = false;
                        }
                    }

                    SQLStatement = TrimmedSQL;
                }
                catch (Exception e)
                {
                    throw new Exception("Error processing uqe property INTERACTIVE\r\n\r\nError: " + e.Message);
                }
            }





            // Declared outside the try so the catch block can delete the worker database and close
            // the progress form.
            WorkerDB wdb = null;

            fmProgress pf = null;

            // A value the caller set takes precedence; otherwise NumberOfLeftJoinsSupported is
            // cast to int and kept for later calls.
            if (EvdaviaSQLStandardID < 0)
            {
                EvdaviaSQLStandardID = (int)NumberOfLeftJoinsSupported;
            }

            // Utilities holds these as static members, so they are shared by every instance and
            // stay set after this call returns.
            Utilities.EvdaviaSQLStandardID = EvdaviaSQLStandardID;

            // The context is Native while the native queries are built, and is switched to
            // WorkerDB before the worker query is generated.
            Utilities.CurrentSQLExecutionContext = Utilities.SQLExecutionContext.Native;



            try
            {
                if (Interactive)
                {
                    pf = new fmProgress("  Executing via Universal Query Engine", "Initialising custom SQL execution", false);
                    pf.Show();
                }

                Stopwatch exTime = new Stopwatch();

                _SQLStatement = SQLStatement;


                // pf exists only when Interactive is true, so every progress call is guarded by
                // that flag.
                if (this.Interactive) pf.UpdateDescription("Parsing SQL query");

                // PATTERNS
                exTime.Start();
                //tokenise, then pattern parse
                this.GetSQLPatterns();
                exTime.Stop();
                this.DebugInfo += "\r\n\r\nGetSQLPatterns -> " + exTime.Elapsed.ToString();

                if (this.Interactive) pf.UpdateDescription("Analyzing query");

                // FILL FIELDS INVOLVED in ALL TABLE FIELDS
                exTime.Reset();
                exTime.Start();
                this.FillFieldsInvolvedForAnyALLFIELDs();
                exTime.Stop();
                this.DebugInfo += "\r\n\r\nFillFieldsInvolvedForAnyALLFIELDs -> " + exTime.Elapsed.ToString();

                exTime.Reset();
                exTime.Start();
                // Built after table.* items have their field lists filled, from the same lists
                // GetSQLPatterns produced.
                SELECTQuery query = new SELECTQuery(this._SELECTparts, this._FROMparts, this._WHEREparts, this._GROUPBYparts, this._HAVINGparts, this._ORDERBYparts);
                SQLQuery = query;
                exTime.Stop();
                this.DebugInfo += "\r\n\r\nInstantiate SELECTQuery -> " + exTime.Elapsed.ToString();


                // ** FROM BREAKUP
                exTime.Reset();
                exTime.Start();
                // t receives the index of the first FROM item not merged into the worker table;
                // the worker query's FROM clause starts there.
                int t;
                string nativequeryconnectionid = "";
                string TrimmedFROM = " ";

                // Reset for each call so the positions CorrectField uses come from this statement
                // only.
                this._tablesmergedinWORKERTABLE = new List<TABLESPECIFIER>();

                // Fields selected into WORKERTABLE, each kept once; passed to the worker database
                // together with the fetched rows.
                List<TABLEFIELDSPECIFIER> allfieldsinvolvedinselectadjusted = new List<TABLEFIELDSPECIFIER>();

                int n;
                // FROM breakup: walks the FROM items from the start, adding tables to
                // _tablesmergedinWORKERTABLE until one cannot share the native query, and leaves n
                // on the first item left out. Example: FROM A INNER JOIN B LEFT JOIN C with no
                // connection IDs merges A, B and C and ends with n equal to the item count; with
                // standard ID 8 it stops at the LEFT JOIN, merging A and B, with n = 2.
                for (n = 0; n < _FROMparts.Count; n++)
                {
                    ISQLPatternEater thefrompart = _FROMparts[n];

                    if (thefrompart.GetType() == typeof(FIRSTTABLE))
                    {
                        TABLESPECIFIER tormd = (thefrompart as FIRSTTABLE).Table;

                        bool bTableIndependent = false;
                        // Looks ahead for a later join on the same table name, a self-join; in
                        // that case only this table goes into the worker table.
                        for (int p = n + 1; p < _FROMparts.Count; p++)
                        {
                            ISQLPatternEater oj = _FROMparts[p];
                            if (oj is IJOIN)
                            {
                                string tablenamecompare = (oj as IJOIN).Table.TableName;
                                if (tormd.TableName.ToUpper() == tablenamecompare.ToUpper())
                                {
                                    bTableIndependent = true;
                                }
                            }
                         
                        }
                        
                        
                        // For the first FROM item the list is still empty, so that table is always
                        // added.
                        if (string.IsNullOrEmpty(tormd.ConnectionID) || this._tablesmergedinWORKERTABLE.Count == 0 || string.IsNullOrEmpty(tormd.AliasName))
                        {
                            this._tablesmergedinWORKERTABLE.Add(tormd);
                        }

                        if (bTableIndependent)
                        {
                            // n moves past this table so the worker query begins with the
                            // following join.
                            n++;
                            break;
                        }
                        else
                        {

                            // A table with its own ConnectionID is fetched alone, and that
                            // connection then serves the native query.
                            if (!string.IsNullOrEmpty(tormd.ConnectionID))
                            {
                                nativequeryconnectionid = tormd.ConnectionID;
                                n++;
                                break;
                            }
                        }
                        
                    }
                    else
                    {
                        // A join whose table name recurs in a later join ends the run without
                        // being merged, which keeps self-joined tables out of WORKERTABLE.
                        bool alreadyadded = false;

                        if (thefrompart is IJOIN)
                        {
                            string tablenamecompare = (thefrompart as IJOIN).Table.TableName;
                            for (int p = n + 1; p < _FROMparts.Count; p++)
                            {
                                ISQLPatternEater oj = _FROMparts[p];
                                if (oj is IJOIN)
                                {
                                    string othertablename = (oj as IJOIN).Table.TableName;
                                    if (tablenamecompare.ToUpper() == othertablename.ToUpper())
                                    {
                                        alreadyadded = true;
                                    }
                                }
                            }
                        }

                        if (alreadyadded)
                        {
                            // Breaks without advancing n, so this join is rebuilt in the worker
                            // query.
                            break;
                        }

                        // A join type that ends the run leaves n on itself; a join of a type not
                        // tested here is skipped and the walk continues.
                        if (thefrompart.GetType() == typeof(INNERJOIN))
                        {
                            INNERJOIN join = (INNERJOIN)thefrompart;
                            // A joined table on another connection cannot share this native query,
                            // so the run ends here.
                            if (!string.IsNullOrEmpty(join.Table.ConnectionID))
                                break;
                            this._tablesmergedinWORKERTABLE.Add(join.Table);
                        }

                        // A FULL JOIN always ends the run.
                        if (thefrompart.GetType() == typeof(FULLJOIN))
                        {
                            break;
                        }
                        if (thefrompart.GetType() == typeof(LEFTJOIN))
                        {
                            LEFTJOIN join = (LEFTJOIN)thefrompart;
                            // With standard ID 8, LEFT and RIGHT joins are never merged and are
                            // left for the worker database.
                            if (this.EvdaviaSQLStandardID == 8 || !string.IsNullOrEmpty(join.Table.ConnectionID))
                                break;
                            this._tablesmergedinWORKERTABLE.Add(join.Table);
                        }
                        if (thefrompart.GetType() == typeof(RIGHTJOIN))
                        {
                            RIGHTJOIN join = (RIGHTJOIN)thefrompart;
                            if (this.EvdaviaSQLStandardID == 8 || !string.IsNullOrEmpty(join.Table.ConnectionID))
                                break;
                            this._tablesmergedinWORKERTABLE.Add(join.Table);
                        }
                    }
                }

                query.FROM.UseOJEscape = ODBCStyleJoin;
                // The native query's FROM text is rendered by the FROM clause object from the name
                // and alias of the last merged table; when the FROM list starts with a table, the
                // list holds at least that table.
                TrimmedFROM = query.FROM.ToString(_tablesmergedinWORKERTABLE[_tablesmergedinWORKERTABLE.Count - 1].TableName,
                    _tablesmergedinWORKERTABLE[_tablesmergedinWORKERTABLE.Count - 1].AliasName);

                t = n;

                List<TABLESPECIFIER> fromtables = new List<TABLESPECIFIER>();
                // Collects the table of every FROM item from t on; each is loaded by its own query
                // into the worker database.
                for (int f = t; f < _FROMparts.Count; f++)
                {
                    ISQLPatternEater itm = _FROMparts[f];

                    if (itm.GetType() == typeof(FIRSTTABLE))
                    {
                        fromtables.Add((itm as FIRSTTABLE).Table);
                    }

                    if (itm.GetType() == typeof(INNERJOIN))
                    {
                        INNERJOIN join = (INNERJOIN)itm;
                        fromtables.Add(join.Table);
                    }

                    if (itm.GetType() == typeof(FULLJOIN))
                    {
                        FULLJOIN join = (FULLJOIN)itm;
                        fromtables.Add(join.Table);
                    }
                    if (itm.GetType() == typeof(LEFTJOIN))
                    {
                        LEFTJOIN join = (LEFTJOIN)itm;
                        fromtables.Add(join.Table);
                    }
                    if (itm.GetType() == typeof(RIGHTJOIN))
                    {
                        RIGHTJOIN join = (RIGHTJOIN)itm;
                        fromtables.Add(join.Table);
                    }
                }

                // .. end of Worker Database FROM Breakup

                string WorkerDatabaseSQL = "SELECT ";
                string allselected = "";
                // Builds the native SELECT list: for each merged table, the fields the query uses,
                // or every schema column when the statement selects *. A field repeated under the
                // same table and field name, compared without regard to case, is listed once.
                foreach (TABLESPECIFIER wtbl in _tablesmergedinWORKERTABLE)
                {
                    List<TABLEFIELDSPECIFIER> tableflds = new List<TABLEFIELDSPECIFIER>();
                    // ALLFIELDS is the bare * form; with it every column is fetched, because the
                    // worker query then selects *.
                    if (this.SQLQuery.SELECT.ALLFIELDS == null)
                        tableflds = query.TableFieldsInvolved(wtbl.TableName);
                    else
                    {
                        // Oh yeah ALL THE FIELDS man....
                        if (String.IsNullOrEmpty(nativequeryconnectionid))
                        {
                            tableflds = this.GetAllTableFieldsFromSchema(wtbl.TableName, this.SourceDataConnectionString);
                        }
                        else
                        {
                            // The schema is read from the connection that will run the native
                            // query, resolved from its ConnectionID.
                            tableflds = GetAllTableFieldsFromSchema(wtbl.TableName, GetEvdaviaConnectionString(Int32.Parse(nativequeryconnectionid)));
                        }
                    }

                    foreach (TABLEFIELDSPECIFIER tblfld in tableflds)
                    {
                        bool add = true;
                        foreach (TABLEFIELDSPECIFIER fld in allfieldsinvolvedinselectadjusted)
                        {
                            if (fld.TableName.ToUpper() == tblfld.TableName.ToUpper() && fld.FieldName.ToUpper() == tblfld.FieldName.ToUpper())
                            {
                                add = false;
                                break;
                            }
                        }

                        if (add)
                        {
                            if (allselected != "")
                                allselected += ",";

                            allselected += tblfld.ToString();
                            allfieldsinvolvedinselectadjusted.Add(tblfld);
                        }
                    }
                }
                WorkerDatabaseSQL += allselected;

                // WHERE clause filtration

                // create conditions comprising those relevant to worker table
                string wheregoesConditionString = "";
                // The native filter uses only ON and WHERE conditions that touch the merged
                // tables.
                wheregoesConditionString = GetOptimizationFilter(this._tablesmergedinWORKERTABLE, query);

                // In the old join style, the ON conditions of merged joins are ANDed onto the
                // WHERE text, up to and including the item naming the last merged table; each
                // non-first item is treated as a join and its container is rendered with flags for
                // LEFT and RIGHT joins.
                if (Utilities.IsOldSQLJoinStyle())
                {
                    string ot = "";
                    foreach (ISQLPatternEater itm in query.FROM.Items)
                    {
                        if (itm is FIRSTTABLE)
                        {
                            ot = (itm as FIRSTTABLE).Table.TableName;
                        }
                        else
                        {
                            ot = (itm as IJOIN).Table.TableName;
                            string added = "(" + (itm as IJOIN).JoinConditionContainer.ToString(itm is LEFTJOIN, itm is RIGHTJOIN) + ")";
                            if (wheregoesConditionString != "") wheregoesConditionString += " AND ";
                            wheregoesConditionString += added;
                        }

                        // The scan stops at the item naming the last merged table, so later joins'
                        // conditions stay out of the native query.
                        if (ot.ToUpper() == this._tablesmergedinWORKERTABLE[this._tablesmergedinWORKERTABLE.Count - 1].TableName.ToUpper())
                        {
                            break;
                        }

                    }
                }

                // WORKER DB ADDITIONAL CONDITIONS BASED HINTS

                if (this._hints != null)
                {
                    // A hint named WORKERTABLE adds its AddFilter with AND, after the generated
                    // filter F is parenthesised, giving (F) AND X; if several such hints exist,
                    // the last one's filter wins.
                    string additional = "";
                    foreach (WorkerTableHint wth in this._hints.Tables)
                    {
                        if (wth.Name == "WORKERTABLE")
                        {
                            if (wth.AddFilter != null)
                            {
                                additional = wth.AddFilter.Filter;
                            }
                        }
                    }

                    if (!string.IsNullOrEmpty(additional))
                    {
                        if (wheregoesConditionString != "")
                        {
                            wheregoesConditionString = "(" + wheregoesConditionString + ") \r\nAND ";
                        }
                        wheregoesConditionString += additional;
                    }
                }

                if (wheregoesConditionString != "")
                {
                    wheregoesConditionString = "\r\nWHERE " + wheregoesConditionString;
                }

                // The native query is the merged SELECT list, the rendered FROM text and the
                // optional WHERE.
                string NativeDatabaseSQL = WorkerDatabaseSQL + " " + TrimmedFROM + wheregoesConditionString;

                string connstring = SourceDataConnectionString;
                // A ConnectionID recorded during the FROM breakup redirects the native query and,
                // below, every remaining table without its own ConnectionID.
                if (nativequeryconnectionid != "")
                {
                    // we have foreign table and will need to use connection of that object obviously...
                    connstring = GetEvdaviaConnectionString(Int32.Parse(nativequeryconnectionid));
                }

                CData cd = new CData(connstring);

                exTime.Stop();
                this.DebugInfo += "\r\n\r\nDetermine native query -> " + exTime.Elapsed.ToString();

                if (this.Interactive) pf.UpdateDescription("Executing native database SQL query");

                this.DebugInfo += string.Format("\r\nExecuting native query:\r\n{0}", NativeDatabaseSQL);
                // **** EXECUTE THE NATIVE QUERY

                exTime.Reset();
                exTime.Start();
                DataTable dt = GetDataTable(connstring, NativeDatabaseSQL);
                exTime.Stop();
                this.DebugInfo += "\r\n\r\nNative query executed -> " + exTime.Elapsed.ToString();

                // Create worker db table from dataset

                if (!this.ExecuteInMemory)
                {

                    // The worker database is ACCESS or SQLCE, as chosen at construction.
                    if (_useACCESSWorkerDB)
                    {
                        wdb = new WorkerDB("ACCESS");
                    }
                    else
                    {
                        wdb = new WorkerDB("SQLCE");
                    }

                    this.DebugInfo += string.Format("\r\n\r\nCreating WORKERTABLE: {0} rows ", dt.Rows.Count);

                    wdb.Interactive = this.Interactive;
                    wdb.ProgressForm = pf;

                    exTime.Reset();
                    exTime.Start();
                    if (Interactive) pf.UpdateDescription("Scanning " + dt.Rows.Count + " rows");
                    // The field list and merged tables go along with the rows; the worker query
                    // reaches these columns through the [index_field] names CorrectField produces.
                    wdb.CreateTableFromDataTableUsingTableNumberPrefixedNames(dt, "WORKERTABLE", allfieldsinvolvedinselectadjusted, _tablesmergedinWORKERTABLE);
                    dt.Dispose();
                    if (this.Interactive && pf.Cancelled)
                    {
                        // Cancellation is checked only after a load completes, and is raised as a
                        // COMException; the catch block then removes the worker database.
                        throw new System.Runtime.InteropServices.COMException("Cancelled", -1147121152);
                    }

                    exTime.Stop();
                    this.DebugInfo += "\r\n\r\nWORKERTABLE created -> " + exTime.Elapsed.ToString();

                }

                if (this.Interactive) pf.UpdateDescription("Creating data cache");


                List<DataTable> _tables = new List<DataTable>();

                List<string> lstdbtables = new List<string>();

                // get edges (remaining tables) and add to worker db
                this._lstWorkerDBTables = fromtables;

                // Loads each remaining table; _lstWorkerDBTables was set to this list just before,
                // so the unalias renamer can resolve these tables' aliases. Entries with the same
                // table name share one load: the first entry's query gathers fields and filters
                // for it and every later entry with that name or alias, so Customers c1 and
                // Customers c2 give one query over Customers. Only the worker-database path
                // records loaded names, so in memory mode a repeated table is fetched again.
                foreach (TABLESPECIFIER fm in fromtables)
                {
                    // Despite its name, true means the table was already loaded and is skipped.
                    bool processTheTable = false;

                    // check if we should be processing this table in the worker db.
                    foreach (string exists in lstdbtables)
                    {
                        if (exists.ToUpper() == fm.TableName.ToUpper())
                        {
                            processTheTable = true;
                            break;
                        }
                    }

                    // process the table
                    if (!processTheTable)
                    {
                        string allselectedinfrom = "";
                        List<TABLESPECIFIER> tablesgoingtodatabit = new List<TABLESPECIFIER>();
                        // determine all fields from all remaining tables (except worker table)
                        for (int tblcounter = fromtables.IndexOf(fm); tblcounter < fromtables.Count; tblcounter++)
                        {
                            TABLESPECIFIER tbl = fromtables[tblcounter];

                            // Fields are looked up by alias when the entry has one, otherwise by
                            // table name, and rendered with aliases replaced by quoted real names.
                            string tableAlias = string.IsNullOrEmpty(tbl.AliasName) ? "" : tbl.AliasName;
                            if (tableAlias.ToUpper() == fm.TableName.ToUpper() || tbl.TableName.ToUpper() == fm.TableName.ToUpper())
                            {
                                tablesgoingtodatabit.Add(tbl);
                                foreach (TABLEFIELDSPECIFIER tblfld in query.TableFieldsInvolved(string.IsNullOrEmpty(tbl.AliasName) ? tbl.TableName : tbl.AliasName))
                                {
                                    string tblfldstring = tblfld.ToString(new Utilities.Renamer(this.TableFieldSpecifierUnAliasRenamer));
                                    // A comma is added after both strings so "T.Name" is not found
                                    // inside "T.Name2"; the check ignores case.
                                    if ((allselectedinfrom + ",").IndexOf(tblfldstring + ",", StringComparison.OrdinalIgnoreCase) < 0)
                                    {
                                        if (allselectedinfrom != "") allselectedinfrom += ",";
                                        allselectedinfrom += tblfld.ToString(new Utilities.Renamer(this.TableFieldSpecifierUnAliasRenamer));
                                    }
                                }
                            }
                        }

                        // With SELECT * every column is fetched, replacing the gathered list.
                        if (this.SQLQuery.SELECT.ALLFIELDS != null)
                        {
                            allselectedinfrom = Utilities.WrapSQLTableOrField(fm.TableName) + ".*";
                        }



                        // The filter covers only this table's entries, and pushed conditions name
                        // the real table, not the alias.
                        string fromwherestuff = "";
                        string ojdefcondfromqueries = "";
                        // add filtration (where constraints)
                        fromwherestuff = GetOptimizationFilter(tablesgoingtodatabit, query);

                        // WORKER DB ADDITIONAL CONDITIONS BASED HINTS

                        if (this._hints != null)
                        {
                            // Hints whose name equals the table name exactly add a filter, ANDed
                            // on, and a join text placed after the table name in FROM; if several
                            // hints match, the last one's values win.
                            string additional = "";
                            foreach (WorkerTableHint wth in this._hints.Tables)
                            {
                                if (wth.Name == fm.TableName)
                                {
                                    if (wth.AddFilter != null)
                                    {
                                        additional = wth.AddFilter.Filter;
                                    }

                                    if (wth.AddJoin != null)
                                    {
                                        ojdefcondfromqueries = wth.AddJoin.Join;
                                    }

                                }
                            }

                            if (!string.IsNullOrEmpty(additional))
                            {
                                if (fromwherestuff != "")
                                {
                                    fromwherestuff += "\r\nAND ";
                                }
                                fromwherestuff += additional;
                            }
                        }

                        if (fromwherestuff != "")
                        {
                            fromwherestuff = "\n WHERE " + fromwherestuff;
                        }

                        // When no fields are used, the whole table is fetched.
                        if (allselectedinfrom == "")
                        {
                            allselectedinfrom = Utilities.WrapSQLTableOrField(fm.TableName) + ".*";
                        }

                        string from = Utilities.WrapSQLTableOrField(fm.TableName) + " " + ojdefcondfromqueries;

                        // With ODBC-style joins, a hint-supplied join is wrapped in an {oj ...}
                        // escape.
                        if (this.ODBCStyleJoin && !string.IsNullOrEmpty(ojdefcondfromqueries))
                        {
                            from = " {oj " + from + "} ";
                        }

                        string thequery = "select " + allselectedinfrom + " from " + from + " " + fromwherestuff;

                        if (this.Interactive) pf.UpdateDescription("Creating data cache [" + fm.TableName + "]");


                        DataTable lookuptable = null;
                        this.DebugInfo += "\r\nPrepared SQL Statement for additional worker table [" + fm.TableName + "]\r\n" + thequery;

                        // A table with its own ConnectionID is read from that connection; the
                        // others use connstring.
                        if (string.IsNullOrEmpty(fm.ConnectionID))
                        {
                            lookuptable = GetDataTable(connstring, thequery);
                        }
                        else
                        {
                            lookuptable = GetDataTable(GetEvdaviaConnectionString(Int32.Parse(fm.ConnectionID)), thequery);
                        }

                        if (Interactive)
                            pf.UpdateDescription("Creating data cache [" + fm.TableName + "] - " + lookuptable.Rows.Count + " rows");

                        if (!this.ExecuteInMemory)
                        {
                            this.DebugInfo += string.Format("\r\n\r\nCreating table {0} in worker database : {1} rows ", fm.TableName, lookuptable.Rows.Count);
                            exTime.Reset();
                            exTime.Start();
                            // Loaded under the real table name, not the alias, and recorded below
                            // so later entries with the same name are skipped.
                            wdb.CreateTableFromDataTable(lookuptable, fm.TableName);
                            lookuptable.Dispose();
                            if (this.Interactive && pf.Cancelled)
                            {
                                throw new System.Runtime.InteropServices.COMException("Cancelled", -1147121152);
                            }
                            // add to dblist
                            lstdbtables.Add(fm.TableName);
                            exTime.Stop();
                            this.DebugInfo += "\r\n\r\ntable created -> " + exTime.Elapsed.ToString();
                        }
                        else
                        {
                            // add to datatable list
                            lookuptable.TableName = fm.TableName;
                            // In memory mode the table is only named and kept in the local list.
                            _tables.Add(lookuptable);
                        }

                    }
                }

                // After all tables are loaded, every AddIndexes hint of every table entry runs as
                // a statement on the worker database.
                if (this._hints != null)
                {
                    string thequery = "";
                    foreach (WorkerTableHint wth in this._hints.Tables)
                    {

                        if (wth.AddIndexes != null)
                        {
                            foreach (AddIndexHint ah in wth.AddIndexes)
                            {
                                thequery = ah.Index;
                                if (!string.IsNullOrEmpty(thequery))
                                    wdb.ExecuteNonQuery(thequery);
                            }
                        }

                    }
                }

                // From here Utilities sees the worker-DB context while the final query is
                // generated.
                Utilities.CurrentSQLExecutionContext = Utilities.SQLExecutionContext.WorkerDB;
                // wdb is null when ExecuteInMemory is set, so the type is only taken from an existing worker database.
                if (wdb != null)
                    Utilities.WorkerDBType = wdb.DBType;

                // Scoot through worker db, starting at workertable
                object result = null;
                exTime.Reset();
                exTime.Start();
                if (!this.ExecuteInMemory)
                {
                    if (this.Interactive) pf.UpdateDescription("Executing query");

                    this.DebugInfo += "\r\n\r\nExecuting worker db query \r\n" + t;
                    // The worker query's FROM starts at item t, the first item not merged into
                    // WORKERTABLE.
                    if (!this.ReturnADODBRecordset)
                        result = ExecuteAgainstWorkerDB(wdb, t);
                    else
                        result = ExecuteAgainstWorkerDBAndGetADODBRecordset(wdb, t);
                }
                //.. executed all stuff
                exTime.Stop();
                this.DebugInfo += "\r\nFinal query -> " + exTime.Elapsed.ToString();

                // Forcing a collection and waiting for pending finalizers runs the finalizers of
                // objects no longer referenced before the worker database is deleted below.
                System.GC.Collect();
                System.GC.WaitForPendingFinalizers();

                // The worker database is kept only when KeepWorkerDBAlive is set; in memory mode
                // none was created.
                if (!this.KeepWorkerDBAlive && !this.ExecuteInMemory)
                    wdb.Delete();

                if (Interactive) pf.UpdateDescription("Query execution complete");

                if (Interactive) pf.Close();

                return result;
            }
            catch (Exception e)
            {
                // Deletion is retried after 1 second and again after 5 seconds; a third failure is
                // ignored so the original error is what gets rethrown.
                if (wdb != null)
                {
                    try
                    {
                        wdb.Delete();
                    }
                    catch
                    {
                        try
                        {
                            System.Threading.Thread.Sleep(1000);
                            wdb.Delete();
                        }
                        catch
                        {
                            try
                            {
                                System.Threading.Thread.Sleep(5000);
                                wdb.Delete();
                            }
                            catch
                            {

                            }
                        }
                    }
                }
                if (Interactive)
                {
                    if (pf != null)
                    {
                        pf.UpdateDescription("ERROR");
                        pf.Close();
                    }
                }

                // Raise back up error if the caller wants it that way
                if (this.ReturnADODBRecordset)
                {
                    // For recordset callers an OleDbException is rethrown as a new Exception with
                    // the same message and the original as inner exception; any other error is
                    // rethrown unchanged.
                    if (e is System.Data.OleDb.OleDbException)
                    {
                        System.Data.OleDb.OleDbException odbce = e as System.Data.OleDb.OleDbException;

                        string err = odbce.Message;
                        if (odbce.InnerException != null)
                        {
                            err += "\r\n\r\n" + odbce.InnerException.Message;
                        }

                        throw new Exception(odbce.Message, odbce);
                    }
                    else
                        throw;
                }
                else
                {
                    // For DataTable callers an exception raised inside a reflection call is
                    // replaced by a plain Exception with the inner message; any other error is
                    // rethrown with its stack intact.
                    if (e is System.Reflection.TargetInvocationException)
                    {
                        throw new Exception((e as System.Reflection.TargetInvocationException).InnerException.Message);
                    }
                    else
                        throw;
                }

            }


        }

        /// <summary>
        /// Returns WORKERTABLE when tableName matches a merged table's real name without regard to
        /// case, otherwise the name unchanged; aliases are not matched here.
        /// </summary>
        string CorrectTable(string tableName)
        {
            bool beenMerged = false;
            // determine if in tables merged in worker table
            foreach (TABLESPECIFIER tbl in this._tablesmergedinWORKERTABLE)
            {
                if (tbl.TableName.ToUpper() == tableName.ToUpper())
                {
                    beenMerged = true;
                    break;
                }
            }

            if (beenMerged)
                return "WORKERTABLE";
            else
                return tableName;
        }

        /// <summary>
        /// Gives the column name a field has in the worker database: for a merged table, its index
        /// in _tablesmergedinWORKERTABLE, an underscore and the field name, in brackets; otherwise
        /// the bare field name. Example: with Orders then Customers merged, Customers.Name gives
        /// [1_Name]. Only the table name is compared, without regard to case.
        /// </summary>
        string CorrectField(TABLEFIELDSPECIFIER tblfld)
        {
            // determines if it has been merged in worker table
            bool tablebeenmerged = false;
            int idx = -1;

            foreach (TABLESPECIFIER tbl in this._tablesmergedinWORKERTABLE)
            {
                if (tbl.TableName.ToUpper() == tblfld.TableName.ToUpper())
                {
                    tablebeenmerged = true;
                    // IndexOf finds the first entry equal to tbl, the entry just matched.
                    idx = this._tablesmergedinWORKERTABLE.IndexOf(tbl);
                    break;
                }



            }

            if (tablebeenmerged)
                return "[" + idx.ToString() + "_" + tblfld.FieldName + "]";
            else
                return tblfld.FieldName;
        }

        /// <summary>
        /// Renamer for the worker query: fields become table.column through CorrectTable and
        /// CorrectField, so Customers.Name above becomes WORKERTABLE.[1_Name] while an unmerged
        /// Items.Qty stays Items.Qty; table.* becomes WORKERTABLE.* or keeps its table; other items
        /// use their own ToString.
        /// </summary>
        public string Renamer(ISQLPatternEater tblfld)
        {
            if (tblfld.GetType() == typeof(TABLEFIELDSPECIFIER))
            {
                TABLEFIELDSPECIFIER tf = (TABLEFIELDSPECIFIER)tblfld;
                return CorrectTable(tf.TableName) + "." + CorrectField(tf);
            }
            else if (tblfld.GetType() == typeof(ALLTABLEFIELDS))
            {
                ALLTABLEFIELDS alltables = (ALLTABLEFIELDS)tblfld;
                return CorrectTable(alltables.TableName) + ".*";
            }
            else
                return tblfld.ToString();
        }

        /// <summary>
        /// Builds an empty table named WORKERTABLE with table1's columns followed by table2's. A
        /// table2 column whose name matches a table1 column without regard to case is prefixed with
        /// table2's name and an underscore, so ID in both tables gives ID and Orders_ID when table2
        /// is named Orders.
        /// </summary>
        DataTable GetNewDataTableFrom2DataTables(DataTable table1, DataTable table2)
        {
            DataTable mergedtable = new DataTable();
            mergedtable.TableName = "WORKERTABLE";
            foreach (DataColumn col in table1.Columns)
            {
                DataColumn newCol = new DataColumn(col.ColumnName, col.DataType);
                mergedtable.Columns.Add(newCol);
            }
            foreach (DataColumn col in table2.Columns)
            {
                string pref = "";
                foreach (DataColumn col1 in table1.Columns)
                {
                    if (col.ColumnName.ToUpper() == col1.ColumnName.ToUpper())
                    {
                        pref = table2.TableName + "_";
                    }
                }

                DataColumn newCol = new DataColumn(pref + col.ColumnName, col.DataType);
                mergedtable.Columns.Add(newCol);
            }

            return mergedtable;
        }

        /// <summary>
        /// Creates, without adding it, a row of mergedTable holding row1's values then row2's.
        /// offset ends at row1's column count minus one, so row2's column y lands at y plus that
        /// count: with 3 and 2 columns, row2's values go to positions 3 and 4. Values are placed by
        /// position, so mergedTable must list its columns in that order, as
        /// GetNewDataTableFrom2DataTables does.
        /// </summary>
        DataRow GetNewDataRowFromMergedTable(DataTable mergedTable, DataRow row1, DataRow row2)
        {
            DataRow mergedrow = mergedTable.NewRow();

            int offset = -1;

            for (int i = 0; i < row1.Table.Columns.Count; i++)
            {
                mergedrow[i] = row1[i];
                offset+=1;
            }

            for (int y = 0; y < row2.Table.Columns.Count; y++)
            {
                mergedrow[y + offset + 1] = row2[y];
            }

            return mergedrow;

        }

        

        /// <summary>
        /// Rewrites the parsed query to run in the worker database, renaming every field through
        /// Renamer. FROM starts at WORKERTABLE and appends each join from startFrom on; WHERE
        /// repeats every top-level condition, so rows that passed the native filters are still
        /// fully tested. The SELECT list, TOP or LIMIT, extra HAVING aggregates, GROUP BY, HAVING
        /// and ORDER BY complete the statement.
        /// </summary>
        string GetWorkerDBSQLQuery(WorkerDB wdb, int startFrom)
        {
            string TrimmedFROM = "FROM ";
            //// Generate Joins Thing
            string from = "WORKERTABLE";

            for (int n = startFrom; n < this._FROMparts.Count; n++)
            {
                ISQLPatternEater itm = this._FROMparts[n];

                if (itm is IJOIN)
                {
                    // Each earlier result is parenthesised before the next join is appended, so
                    // joins nest to the left: WORKERTABLE J1, then (WORKERTABLE J1) J2. Items that
                    // are not joins are skipped.
                    from = string.Format("{0}", from == "WORKERTABLE" ? from : "(" + from + ")" );
                    // ToString(Renamer) is reached through reflection on the item's runtime type,
                    // so an exception inside it arrives wrapped in a TargetInvocationException,
                    // which Execute unwraps for DataTable callers.
                    from = from + itm.GetType().InvokeMember("ToString", System.Reflection.BindingFlags.InvokeMethod, null, itm, new object[] { new Utilities.Renamer(this.Renamer) });
                }
            }
            TrimmedFROM += from;

            // work out where boolean condition first
            string wherecond = "";
            // Generate Where Clause
            for (int o = 0; o < this._WHEREparts.Count; o++)
            {
                // Operators, conditions and containers are appended in order, each after a space;
                // other WHERE item types are left out.
                ISQLPatternEater wherepart = this._WHEREparts[o];

                if (wherepart is IBooleanOperator)
                {
                    wherecond += " " + wherepart.ToString();
                }

                if (wherepart.GetType() == typeof(CONDITION))
                {
                    CONDITION _condition = (CONDITION)wherepart;
                    wherecond += " " + _condition.ToString(new Utilities.Renamer(this.Renamer), false, false);
                }
                if (wherepart.GetType() == typeof(CONDITIONCONTAINER))
                {
                    CONDITIONCONTAINER cc = (CONDITIONCONTAINER)wherepart;
                    wherecond += " " + cc.ToString(new Utilities.Renamer(this.Renamer));
                }
            }

            // Generate SELECT Clause
            string selectclause = "";
            // Keeps the rendered text of each selected item; used below to avoid repeating HAVING
            // aggregates and passed to the ORDER BY rendering.
            List<string> selitms = new List<string>();
            foreach (ISQLPatternEater sp in this._SELECTparts)
            {
                if (selectclause != "")
                    selectclause += ",";

                if (sp.GetType() == typeof(TABLEFIELDSPECIFIER))
                {
                    string tfvalue = (sp as TABLEFIELDSPECIFIER).ToString(new Utilities.Renamer(this.Renamer));
                    selitms.Add(tfvalue);
                    selectclause += tfvalue;
                }
                else if (sp.GetType() == typeof(AGGREGATE))
                {
                    string aggvalue = (sp as AGGREGATE).ToString(new Utilities.Renamer(this.Renamer));
                    selitms.Add(aggvalue);
                    selectclause += aggvalue;
                }
                else if (sp.GetType() == typeof(MathExpression))
                {
                    string mathexpression = Utilities.GetCorrectToString(sp, new Utilities.Renamer(this.Renamer));
                    selitms.Add(mathexpression);
                    selectclause += mathexpression;
                }
                else if (sp.GetType() == typeof(CASEStatement))
                {
                    string caseexpression = Utilities.GetCorrectToString(sp, new Utilities.Renamer(this.Renamer));
                    selitms.Add(caseexpression);
                    selectclause += caseexpression;
                }
                else if (sp is IFunction)
                {
                    // A function is checked for a public ToString(Renamer) by comparing each
                    // method's signature text. Without one, the default ToString is used and
                    // fields inside the function are not renamed.
                    Type tt = sp.GetType();

                    System.Reflection.MemberInfo[] info = tt.GetMethods();
                    bool found = false;

                    if (info != null)
                    {
                        foreach (System.Reflection.MemberInfo inf in info)
                        {
                            if (inf.ToString() == "System.String ToString(Renamer)")
                            {
                                found = true;
                                break;
                            }
                        }
                    }

                    if (found == false) // evdavia uqe. doesnt support complex functions with custom ToString(Renmer), do standard ToString
                    {
                        string s = ((ISQLEater)sp).ToString();
                        selitms.Add(s);
                        selectclause += s;
                    }
                    else
                    {

                        Utilities.Renamer rn = new Utilities.Renamer(this.Renamer);
                        object res = tt.InvokeMember("ToString", System.Reflection.BindingFlags.InvokeMethod, null, sp, new object[] { rn });

                        selectclause += (string)res;
                        selitms.Add((string)res);
                    }



                }
                else if (sp.GetType() == typeof(ALLTABLEFIELDS))
                {
                    // A table.* that renders as WORKERTABLE.* would return every merged table's
                    // columns, so it is expanded into that table's schema columns, each renamed to
                    // its prefixed worker column. The name is first checked against merged tables'
                    // aliases so the schema lookup gets the real name.
                    if (Utilities.GetCorrectToString(sp, new Utilities.Renamer(this.Renamer)) == "WORKERTABLE.*")
                    {
                        // convert
                        string convertedTableName = (sp as ALLTABLEFIELDS).TableName;

                        // first determine if it has been merged intO WORKERTABLE
                        foreach (TABLESPECIFIER t in this._tablesmergedinWORKERTABLE)
                        {
                            string ss = string.IsNullOrEmpty(t.AliasName) ? "" : t.AliasName;

                            if (ss.ToUpper() == convertedTableName.ToUpper())
                            {
                                convertedTableName = t.TableName;
                                break;
                            }
                        }
                        List<TABLEFIELDSPECIFIER> ltFields = GetAllTableFieldsFromSchema(convertedTableName, this.SourceDataConnectionString);

                        bool first = true;

                        foreach (TABLEFIELDSPECIFIER fld in ltFields)
                        {
                            // The comma before the first expanded column was already added above,
                            // so only later columns get one here.
                            if (selectclause != "" && !first)
                                selectclause += ",";
                            first = false;
                            selectclause += fld.ToString(new Utilities.Renamer(this.Renamer));
                        }
                    }
                    else
                    {
                        selectclause += Utilities.GetCorrectToString(sp, new Utilities.Renamer(this.Renamer));
                    }
                }
                else if (sp is ILiteralSELECTField)
                {
                    string litvalue = Utilities.GetCorrectToString(sp, new Utilities.Renamer(this.Renamer));
                    selitms.Add(litvalue);
                    selectclause += litvalue;
                }
                else if (sp.GetType() == typeof(DISTINCT))
                {
                    // DISTINCT and TOP are not list items; they are written into the SELECT prefix
                    // below.
                    continue;
                }
                else if (sp.GetType() == typeof(TOP_N))
                {
                    // DONT DO ANYTHING
                    continue;
                }
                else if (sp.GetType() == typeof(ALLFIELDS))
                {
                    // A bare * selects every worker column, prefixed names included.
                    selectclause += "*";
                }
                else // throw an Exception if we have an unhandled ISQLEater
                {
                    // Any other item type stops the query with an exception naming the type.
                    throw new Exception("Unhandled type in ExecuteAgainstWorkerDB " + sp.GetType().ToString());
                }

                // Aliases are written in double quotes after the item.
                if (sp is IOperand)
                {
                    IOperand o = sp as IOperand;
                    if (!String.IsNullOrEmpty(o.Alias))
                    {
                        selectclause = selectclause + " AS \"" + o.Alias + "\"";
                    }
                }

                if (sp is ILiteralSELECTField)
                {
                    ILiteralSELECTField il = sp as ILiteralSELECTField;
                    if (!String.IsNullOrEmpty(il.Alias))
                    {
                        selectclause = selectclause + " AS \"" + il.Alias + "\"";
                    }
                }
            }

            string selectstring = "SELECT";
            if (this.SQLQuery.SELECT.DISTINCT != null)
                selectstring += " " + this.SQLQuery.SELECT.DISTINCT.ToString();

            if (this.SQLQuery.SELECT.TOP != null)
            {
                // The TOP form depends on the worker database: the parsed TOP text for ACCESS,
                // TOP(n) for SQLCE, nothing for SQLITE, where LIMIT n is appended at the end, and
                // the parsed text for any other type.
                if (this._useACCESSWorkerDB)
                {
                    selectstring += " " + this.SQLQuery.SELECT.TOP.ToString();
                }
                else
                {
                    if (wdb.DBType == "SQLCE")
                    {
                        selectstring += " TOP(" + this.SQLQuery.SELECT.TOP.NumberOfRows + ")";
                    }
                    else if (wdb.DBType == "SQLITE")
                    {
                        // do nothing
                    }
                    else
                    {
                        selectstring += " " + this.SQLQuery.SELECT.TOP.ToString();
                    }
                }
            }

            selectstring += " " + selectclause;

            // ADD ANY REMAINING POTENTIAL AGGREGATE FUNCTIONS WHICH ARENT ALREADY IN SELECT CLAUSE TO BE CALCULABLE IN HAVING
            List<_1ArgFunction> missingfunctions = this.SQLQuery.HAVING.GetAggregateFunctions();
            // Aggregates used in HAVING whose rendered text is not exactly one of the selected
            // items are added as SITempAggregate1, SITempAggregate2 and so on, numbered only among
            // those added.
            int i = 1;
            foreach (_1ArgFunction arg in missingfunctions)
            {
                string thefunc = arg.ToString(new Utilities.Renamer(this.Renamer));
                if (!selitms.Contains(thefunc))
                {
                    selectstring += ", " + thefunc + " AS SITempAggregate" + i.ToString();
                    i++;
                }
            }

            selectstring += " " + TrimmedFROM;


            if (wherecond != "")
            {
                selectstring += " WHERE " + wherecond;
            }

            // GROUP BY, HAVING and ORDER BY are appended directly, with no keyword or space added
            // here; ORDER BY also receives the selected item texts.
            selectstring += this.SQLQuery.GROUPBY.ToString(new Utilities.Renamer(this.Renamer));

            selectstring += this.SQLQuery.HAVING.ToString(new Utilities.Renamer(this.Renamer));

            selectstring += this.SQLQuery.ORDERBY.ToString(new Utilities.Renamer(this.Renamer), selitms);

            // LIMIT goes last, after ORDER BY, as SQLite syntax requires.
            if (wdb.DBType == "SQLITE")
            {
                if (SQLQuery.SELECT.TOP != null)
                {
                    selectstring += " LIMIT " + SQLQuery.SELECT.TOP.NumberOfRows;
                }
            }

            return selectstring;
        }

        /// <summary>
        /// Builds the worker query from startFrom and returns the worker database's result as an
        /// ADODB Recordset, or null if the result is not one.
        /// </summary>
        object ExecuteAgainstWorkerDBAndGetADODBRecordset(WorkerDB wdb, int startFrom)
        {
            string finalquery = GetWorkerDBSQLQuery(wdb, startFrom);

            this.DebugInfo += "\r\nExecuting query against worker db : \r\n\r\n" + finalquery;

            return wdb.ExecuteADODBQuery(finalquery) as ADODB.Recordset;
        }

        /// <summary>
        /// Runs the worker query and strips the number-and-underscore prefix from the result's
        /// column names. For each column, prefixes 0_ to 99_ are tried in order and the first match
        /// is removed, so 1_Name becomes Name. If that name is taken, the DataTable refuses the
        /// rename and Name0, Name1 and so on up to Name99 are tried. Any column starting with such
        /// a prefix is stripped, whatever its source.
        /// </summary>
        DataTable ExecuteAgainstWorkerDB(WorkerDB wdb, int startFrom)
        {

            string finalquery = GetWorkerDBSQLQuery(wdb, startFrom);

            this.DebugInfo += "\r\nExecuting query against worker db : \r\n\r\n" + finalquery;

            DataTable result = wdb.ExecuteQuery(finalquery);

            // remove coding convention from column names..

            foreach (DataColumn col in result.Columns)
            {
                for (int i = 0; i < 100; i++)
                {
                    string codingconvention = i.ToString() + "_";

                    // Stops once the prefix is longer than the name, so Substring never reads past
                    // its end.
                    if (codingconvention.Length > col.ColumnName.Length)
                        break;

                    // A longer number cannot be mistaken for a shorter one: 12_X does not match 1_
                    // because its second character is 2.
                    if (codingconvention == col.ColumnName.Substring(0, codingconvention.Length))
                    {
                        // has coding convention.. strip it
                        string NewColumnName = col.ColumnName.Substring(codingconvention.Length);

                        try
                        {
                            col.ColumnName = NewColumnName;
                            break;
                        }
                        catch
                        {
                            // duplicate names!
                            for (int j = 0; j < 100; j++)
                            {
                                try
                                {
                                    col.ColumnName = NewColumnName + j.ToString();
                                    break;
                                }
                                catch
                                {
                                }
                            }
                            break;      // break out of coding convention check
                        }

                    }
                }
            }

            //.. end of coding convnetion removal

            return result;
            //.. end of executing against worker db

        }

        void GetNativeQueryParts()
        {
        }
    }
}

using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace ValmeVex.Data.MemoryDB
{
    /// <summary>
    /// Builds a query through fluent calls and runs it over the tables in _dw; select, join, filter
    /// and group settings are kept in parallel arrays and lists that must stay aligned by index.
    /// </summary>
    internal class SELECT : ISELECT, ISELECTInternals
    {
        private bool _DISTINCT;
        private int _TOPN = -1;

        internal enum AggregateTypes
        {
            NONE,
            SUM
        }

        private enum JoinTypes
        {
            Inner = 1,
            Left = 2
        }
        private string[] _selectJOINLHScolumnTableNames = null;
        private string[] _selectJOINLHScolumnNames = null;
        private string[] _selectJOINRHScolumnTableNames = null;
        private string[] _selectJOINRHScolumnNames = null;
        private string[] _selectcolumnTableNames = null;
        private string[] _selectcolumnNames = null;
        private string[] _selectcolumnAliases = null;
        private object[] _selectcolumnLiterals = null;
        private string[] _selectcolumnStringTemplates = null;

        private List<int> _JOINNumbers = new List<int>();

        private List<string> _INNERJOINTableNames = new List<string>();
        private List<string> _JOINTableNames = new List<string>();
        private List<JoinTypes> _TableJoinTypes = new List<JoinTypes>();

        private bool _takeANDFlag = true;

        private List<string> _filterColumnTableNames = new List<string>();
        private List<string> _filterColumnNames = new List<string>();
        private List<object[]> _filterColumnValues = new List<object[]>();

        private List<string> _GROUPBYcolumnTableNames = new List<string>();
        private List<string> _GROUPBYcolumnNames = new List<string>();
        private List<string> _TablesForWhichToFilterByRowNumbers = new List<string>();
        private List<int[]> _RowsForTablesForWhichToFilterByRowNumbers = new List<int[]>();

        private Database _dw;
        private AggregateTypes[] _selectcolumnAggregates = null;
        private string[] _queryTableNames = null;
        private string _SUMcolumnName = null;
        private string _FROMTableName = null;

        internal SELECT(Database dw)
        {
            _dw = dw;
        }

        #region ISELECT
        public ISELECT DISTINCT 
        {
            get
            {
                _DISTINCT = true;
                return this;
            }
        }

        public ISELECT TOP(int N)
        {
            _TOPN = N;
            return this;
        }

        public ISELECTCOLUMN COLUMN(string columnName)
        {
            AddColumnTableName("");
            AddColumn(columnName, AggregateTypes.NONE);
            AddColumnAlias(columnName);
            return new SELECTCOLUMN(this);
        }

        public ISELECTTABLECOLUMN COLUMN(string tableName, string columnName)
        {
            AddColumnTableName(tableName);
            AddColumn(columnName, AggregateTypes.NONE);
            AddColumnAlias(columnName);
            return new SELECTTABLECOLUMN(this);
        }

        public ISELECTCOLUMNS COLUMNS(params string[] columnNames)
        {            
            if (columnNames != null)
            {
                foreach(string columnName in columnNames)
                {
                    COLUMN(columnName);
                }
            }
            return new SELECTCOLUMNS(this);
        }

        public ISELECTSUMCOLUMN SUM(string columnName)
        {
            AddColumnTableName("");
            AddColumn(columnName, AggregateTypes.SUM);
            AddColumnAlias("SUM(" + columnName + ")");
            // Only a SUM that is the first select column is recorded for the fast single-SUM path
            // in Execute.
            if (_selectcolumnNames.Length == 1)
            {
                _SUMcolumnName = columnName;
            }
            return new SELECTSUMCOLUMN(this);
        }

        public ISELECTSUMCOLUMN SUM(string tableName, string columnName)
        {
            AddColumnTableName(tableName);
            AddColumn(columnName, AggregateTypes.SUM);
            AddColumnAlias("SUM(" + tableName + "." + columnName + ")");
            if (_selectcolumnNames.Length == 1)
            {
                _SUMcolumnName = columnName;
            }
            return new SELECTSUMCOLUMN(this);
        }
        #endregion

        #region ISELECTInternals

        public void AddJOINColumnLHS(string tableName, string columnName)
        {
            // Each ON pair is tagged with the number of joined tables so far; an ON pair added
            // after the Nth joined table belongs to join N.
            _JOINNumbers.Add(_TableJoinTypes.Count);

            if (_selectJOINLHScolumnTableNames == null)
            {
                _selectJOINLHScolumnTableNames = new string[] { tableName };
            }
            else
            {
                Array.Resize(ref _selectJOINLHScolumnTableNames, _selectJOINLHScolumnTableNames.Length + 1);
                _selectJOINLHScolumnTableNames[_selectJOINLHScolumnTableNames.Length - 1] = tableName;
            }

            if (_selectJOINLHScolumnNames == null)
            {
                _selectJOINLHScolumnNames = new string[] { columnName };
            }
            else
            {
                Array.Resize(ref _selectJOINLHScolumnNames, _selectJOINLHScolumnNames.Length + 1);
                _selectJOINLHScolumnNames[_selectJOINLHScolumnNames.Length - 1] = columnName;
            }
        }
        public void AddJOINColumnRHS(string tableName, string columnName)
        {
            if (_selectJOINRHScolumnTableNames == null)
            {
                _selectJOINRHScolumnTableNames = new string[] { tableName };
            }
            else
            {
                Array.Resize(ref _selectJOINRHScolumnTableNames, _selectJOINRHScolumnTableNames.Length+1);
                _selectJOINRHScolumnTableNames[_selectJOINRHScolumnTableNames.Length - 1] = tableName;
            }

            if (_selectJOINRHScolumnNames == null)
            {
                _selectJOINRHScolumnNames = new string[] { columnName };
            }
            else
            {
                Array.Resize(ref _selectJOINRHScolumnNames, _selectJOINRHScolumnNames.Length + 1);
                _selectJOINRHScolumnNames[_selectJOINRHScolumnNames.Length - 1] = columnName;
            }            
        }

        public void AddColumnTableName(string tableName)
        {
            if (_selectcolumnTableNames == null)
            {
                _selectcolumnTableNames = new string[] { tableName };
            }
            else
            {
                Array.Resize(ref _selectcolumnTableNames, _selectcolumnTableNames.Length+1);
                _selectcolumnTableNames[_selectcolumnTableNames.Length - 1] = tableName;
            }
        }
        /// <summary>
        /// All per-column arrays grow together, so index ci means the same select column in each;
        /// the alias, literal and template setters below always write to the last column.
        /// </summary>
        public void AddColumn(string columnName, AggregateTypes aggregateType)
        {
            if (_selectcolumnNames == null)
            {
                _selectcolumnNames = new string[] { columnName };
                _selectcolumnAliases = new string[] { columnName };
                _selectcolumnLiterals = new object[1];
                _selectcolumnStringTemplates = new string[1];
                _selectcolumnAggregates = new AggregateTypes[] { aggregateType };
            }
            else
            {
                Array.Resize(ref _selectcolumnNames, _selectcolumnNames.Length + 1);
                _selectcolumnNames[_selectcolumnNames.Length - 1] = columnName;
                Array.Resize(ref _selectcolumnAggregates, _selectcolumnAggregates.Length + 1);
                _selectcolumnAggregates[_selectcolumnAggregates.Length - 1] = aggregateType;
                Array.Resize(ref _selectcolumnAliases, _selectcolumnAliases.Length + 1);
                _selectcolumnAliases[_selectcolumnAliases.Length - 1] = columnName;
                Array.Resize(ref _selectcolumnLiterals, _selectcolumnLiterals.Length + 1);
                _selectcolumnLiterals[_selectcolumnLiterals.Length - 1] = null;
                Array.Resize(ref _selectcolumnStringTemplates, _selectcolumnStringTemplates.Length + 1);
                _selectcolumnStringTemplates[_selectcolumnStringTemplates.Length - 1] = null;
            }
        }
        public void AddColumnAlias(string aliasName)
        {
            _selectcolumnAliases[_selectcolumnAliases.Length - 1] = aliasName;
        }
        public void AddSelectLiteralValue(object value)
        {
            _selectcolumnLiterals[_selectcolumnLiterals.Length - 1] = value;
        }
        public void AddSelectStringTemplate(string template)
        {
            _selectcolumnStringTemplates[_selectcolumnStringTemplates.Length - 1] = template;
        }

        private void AddQueryTable(string tableName)
        {
            if (_queryTableNames == null)
            {
                _queryTableNames = new string[] { tableName };
            }
            else
            {
                Array.Resize(ref _queryTableNames, _queryTableNames.Length+1);
                _queryTableNames[_queryTableNames.Length - 1] = tableName;
            }
        }

        public void SetFROMTableName(string tableName)
        {
            _FROMTableName = tableName;
            AddQueryTable(tableName);
        }

        /*BELOW WE STORE THE STRING SPECIFIED BY THE USER TO TAKE INTO COSIDERATION FILTERS OR ROWS*/

        public void AddINNERJOINTableName(string tableName)
        {
            _INNERJOINTableNames.Add(tableName);
            _JOINTableNames.Add(tableName);
            _TableJoinTypes.Add(JoinTypes.Inner);
            AddQueryTable(tableName);
        }

        public void AddLEFTJOINTableName(string tableName)
        {
            _JOINTableNames.Add(tableName);
            _TableJoinTypes.Add(JoinTypes.Left);
            AddQueryTable(tableName);
        }

        public void SetTakeANDFlag(bool flag)
        {
            _takeANDFlag = flag;
        }
        
        public void AddFilterColumn(string tableName, string columnName)
        {
            // While the flag is false, filter calls are dropped, so the column, value and
            // row-number lists stay aligned by index.
            if (_takeANDFlag == false)
                return;

            _filterColumnTableNames.Add(tableName);
            _filterColumnNames.Add(columnName);
        }

        public void AddFilterColumn(string columnName)
        {
            if (_takeANDFlag == false)
                return;

            _filterColumnTableNames.Add("");
            _filterColumnNames.Add(columnName);
        }

        public void AddFilterColumnValues(object[] columnValues)
        {
            if (_takeANDFlag == false)
                return;

            _filterColumnValues.Add(columnValues);
        }

        public void AddGROUPBYColumnTableName(string tableName)
        {
            _GROUPBYcolumnTableNames.Add(tableName);
        }

        public void AddGROUPBYColumn(string columnName)
        {
            _GROUPBYcolumnNames.Add(columnName);
        }

        /// <summary>
        /// Names are stored in upper case so the once-per-table rule and later lookups ignore case.
        /// </summary>
        public void AddTableForWhichToFilterOutRows(string tableName)
        {
            if (_takeANDFlag == false)
                return;
            string upperTableName = tableName.ToUpper();
            if (_TablesForWhichToFilterByRowNumbers.Contains(upperTableName))
            {
                throw new Exception("TABLEROWNUMBERS filter may only be used once per table");
            }
            _TablesForWhichToFilterByRowNumbers.Add(upperTableName);
        }

        public void AddRowsForTableForWhichToFilterOutRows(int[] rowNumbers)
        {
            if (_takeANDFlag == false)
                return;

            _RowsForTablesForWhichToFilterByRowNumbers.Add(rowNumbers);
        }

        #endregion

        #region Internal helpers

        /// <summary>
        /// Builds a DISTINCT key by joining values with "^^^" and using a fixed marker for null, so
        /// null is told apart from an empty string; values whose text contains the separator can
        /// produce the same key.
        /// </summary>
        private string GetRowValuesAsString(object[] values)
        {
            StringBuilder key = new StringBuilder();

            for (int i = 0; i < values.Length; i++)
            {
                if (i > 0)
                {
                    key.Append("^^^");
                }
                if (values[i] == null)
                {
                    key.Append("<#F!+NULL+!F#>");
                }
                else
                {
                    key.Append(values[i].ToString());
                }
            }

            return key.ToString();
        }

        #endregion

        private void ResolveTableNames()
        {
            //Resolve SELECT column table names. For example if the SELECT column has been specified by as users using the
            //non-table prefixed tag (COLUMN(column name)) then this function will resolve the table name in the way user 
            //could have specifed it for a table prefixed column e.g. tbltable.column
            for (int ci = 0; ci < _selectcolumnTableNames.Length; ci++)
            {
                // An empty table name means the column was given without a table; it is given the
                // first query table, in FROM then join order, with a column of that name
                // regardless of case. A name found in no table stays empty.
                if (_selectcolumnTableNames[ci] == "")
                {
                    bool colfound = false;
                    foreach (string tableName in _queryTableNames)
                    {
                        ITable tbl = _dw.GetTable(tableName);
                        foreach (string columnName in tbl.ColumnNames)
                        {
                            if (columnName.ToUpper() == _selectcolumnNames[ci].ToUpper())
                            {
                                _selectcolumnTableNames[ci] = tableName;
                                colfound = true;
                                break;
                            }
                        }
                        if (colfound)
                        {
                            break;
                        }
                    }
                }
            }
        }

        private void ResolveWHEREColumnTableNames()
        {
            //Resolve WHERE column table names. For example if the WHERE column has been specified by as users using the
            //non-table prefixed tag (FILTERBYCOLUMN(column name)) then this function will resolve the table name in the way user 
            //could have specifed it for a table prefixed column e.g. tbltable.column
            for (int ci=0; ci < _filterColumnTableNames.Count; ci++)
            {
                if (string.IsNullOrEmpty(_filterColumnTableNames[ci]) )
                {                    
                    bool colfound = false;
                    foreach (string tableName in _queryTableNames)
                    {
                        ITable tbl = _dw.GetTable(tableName);
                        foreach (string columnName in tbl.ColumnNames)
                        {                            
                            if (columnName.ToUpper() == _filterColumnNames[ci].ToUpper())
                            {
                                _filterColumnTableNames[ci] = tableName;
                                colfound = true;
                                break;
                            }
                        }
                        if (colfound)
                        {
                            break;
                        }
                    }
                }
            }
        }

        private void ResolveGROUPBYColumnTableNames()
        {
            for (int ci = 0; ci < _GROUPBYcolumnTableNames.Count; ci++)
            {
                if (string.IsNullOrEmpty(_GROUPBYcolumnTableNames[ci]) )
                {                    
                    bool colfound = false;
                    foreach (string tableName in _queryTableNames)
                    {
                        ITable tbl = _dw.GetTable(tableName);
                        foreach (string columnName in tbl.ColumnNames)
                        {                            
                            if (columnName.ToUpper() == _GROUPBYcolumnNames[ci].ToUpper())
                            {
                                _GROUPBYcolumnTableNames[ci] = tableName;
                                colfound = true;
                                break;
                            }
                        }
                        if (colfound)
                        {
                            break;
                        }
                    }
                }
            }
        }

        //This return a list of table columns involved in a specified JOIN group. 
        //A JOIN group can be considered a block of conditions. A pair of LHS columns and a RHS columns. A Join group comprise of 
        //one LHS column and on RHS column. Multiple LHS and RHS columns can comprise a JOIN statement. Each LHS/RHS pair is a join group.
        //The RHS/LHS pairs get ANDeded (logically) and the join group collection table gets joinned with the next table to perform the JOIN in
        //the order specied by the sequence of the RHS/LHS columns specified and the join type
        private List<string> GetTableColumnNamesInvolvedInJoinNumber(string tableName, int joinnumber)
        {
            List<string> cols = new List<string>();
            for (int i = 0; i < _JOINNumbers.Count; i++)
            {
                if (_JOINNumbers[i] == joinnumber)
                {
                    if (_selectJOINLHScolumnTableNames[i] == tableName)
                    {
                        cols.Add(_selectJOINLHScolumnNames[i]);
                    }
                    else if (_selectJOINRHScolumnTableNames[i] == tableName)
                    {
                        cols.Add(_selectJOINRHScolumnNames[i]);
                    }
                }
            }

            return cols;
        }

        //see GetTableColumnNamesInvolvedInJoinNumber. This also returns the table and the column names on the other side of the join as did for the specified
        //table at the start of the method call.
        private KeyValuePair<List<string>, List<KeyValuePair<string, string>>> GetTableColumnNamesInvolvedInJoinNumberPLUSTableAndColumnsOOHS(string tableName, int joinnumber)
        {
            List<string> cols1 = new List<string>();
            List<KeyValuePair<string, string>> cols2 = new List<KeyValuePair<string, string>>();
            for (int i = 0; i < _JOINNumbers.Count; i++)
            {
                if (_JOINNumbers[i] == joinnumber)
                {
                    if (_selectJOINLHScolumnTableNames[i] == tableName)
                    {
                        cols1.Add(_selectJOINLHScolumnNames[i]);
                        cols2.Add(new KeyValuePair<string, string>(_selectJOINRHScolumnTableNames[i], _selectJOINRHScolumnNames[i]));
                    }
                    else if (_selectJOINRHScolumnTableNames[i] == tableName)
                    {
                        cols1.Add(_selectJOINRHScolumnNames[i]);
                        cols2.Add(new KeyValuePair<string, string>(_selectJOINLHScolumnTableNames[i], _selectJOINLHScolumnNames[i]));
                    }
                }
            }

            return new KeyValuePair<List<string>, List<KeyValuePair<string, string>>>(cols1, cols2);
        }

        private IResultSet ExecuteJOINMultipleWithGROUPBY()
        {
            IResultSetInternals rs = new ResultSet();
            // Zero or a negative TOP value means no limit; -1 never equals a row count, so the
            // loop below never stops early.
            int _TOP_N = -1;
            Dictionary<string, int> uniqueValues = new Dictionary<string, int>();
            string valuesString = "";
            if (_TOPN > 0)
            {
                _TOP_N = _TOPN;
            }

            ResolveTableNames();
            ResolveWHEREColumnTableNames();
            ResolveGROUPBYColumnTableNames();

            //if we have Group by columns then we have to check if there are columns that need aggregating which have not been computed.
            //SUM columns without GROUP BY make one group of all rows, as in SQL.
            if (_GROUPBYcolumnNames.Count > 0 || _selectcolumnAggregates.Contains(AggregateTypes.SUM))
            {
                List<string> UNAGGRegGROUPBYCols = new List<string>();
                List<string> AGGRegNONGROUPBYCols = new List<string>();
                for (int si = 0; si < _selectcolumnNames.Length; si++)
                {
                    bool isGroupByCol = false;
                    for (int gi = 0; gi < _GROUPBYcolumnNames.Count; gi++)
                    {
                        // Both sides are compared after table-name resolution, so a column given
                        // with or without a table prefix matches the same GROUP BY entry, as long
                        // as the case is identical.
                        if (_selectcolumnTableNames[si] == _GROUPBYcolumnTableNames[gi] && _selectcolumnNames[si] == _GROUPBYcolumnNames[gi])
                        {
                            isGroupByCol = true;
                        }
                    }

                    if (isGroupByCol == false && _selectcolumnAggregates[si] == AggregateTypes.NONE)
                    {
                        UNAGGRegGROUPBYCols.Add(_selectcolumnNames[si]);
                    }
                    else if (isGroupByCol == true && _selectcolumnAggregates[si] == AggregateTypes.SUM)
                    {
                        AGGRegNONGROUPBYCols.Add(_selectcolumnNames[si]);
                    }
                }

                string errorMessage = "";
                if (UNAGGRegGROUPBYCols.Count > 0)
                {
                    errorMessage = "Columns " + string.Join(",", UNAGGRegGROUPBYCols.ToArray()) + " have to be aggregated as they do not appear in GROUP BY clause.";
                }
                if (AGGRegNONGROUPBYCols.Count > 0)
                {
                    errorMessage += (string.IsNullOrEmpty(errorMessage) ? "" : "\r\n") + "Columns " + string.Join(",", AGGRegNONGROUPBYCols.ToArray()) + " cant be aggregated as they appear in GROUP BY clause.";
                }
                if (!string.IsNullOrEmpty(errorMessage))
                {
                    throw new Exception(errorMessage);
                }
            }

            //Get the columns used in the WHERE part of the query for each table involved in the FROM being the primary one and the JOINED ones comprising the 
            //JOIN statement
            Dictionary<string, KeyValuePair<List<string>, List<object[]>>> tableWhereCols = new Dictionary<string, KeyValuePair<List<string>, List<object[]>>>();
            Dictionary<string, List<int>> tableusefulrows = new Dictionary<string, List<int>>();

            Dictionary<string, Dictionary<int, int>> fastlookupTableUsefulRows = new Dictionary<string, Dictionary<int, int>>();
            foreach (string table in _queryTableNames)
            {
                List<string> wcols = new List<string>();
                List<object[]> wvals = new List<object[]>();
                for (int i = 0; i < _filterColumnTableNames.Count; i++)
                {
                    if (_filterColumnTableNames[i].ToUpper() == table.ToUpper())
                    {
                        wcols.Add(_filterColumnNames[i]);
                        wvals.Add(_filterColumnValues[i]);
                    }
                }
                tableWhereCols.Add(table, new KeyValuePair<List<string>, List<object[]>>(wcols, wvals));
            }

            //This block is executed for each table in turn so the function GetAdditionalRowsToFilterForTable is getting specific table to filter its 
            //row numbers. This is a TABLEROWNUMBERS filter
            foreach (string table in _queryTableNames)
            {
                // WHERE filters and TABLEROWNUMBERS filters run on each table before any join, so
                // filtered-out rows never take part in a join.
                int[] addtlrows = GetAdditionalRowsToFilterForTable(table);
                ITable tmptbl = _dw.GetTable(table);
                List<int> rows = tmptbl.FilterAndGetRowNumbersList(tableWhereCols[table].Key.ToArray(), tableWhereCols[table].Value.ToArray(), addtlrows);
                Dictionary<int, int> dictrows = new Dictionary<int, int>();
                foreach (int rownumber in rows)
                {
                    // Add throws if the filter returns the same row number twice; the dictionary
                    // gives constant-time checks during the join.
                    dictrows.Add(rownumber, rownumber);
                }
                tableusefulrows.Add(table, rows);
                fastlookupTableUsefulRows.Add(table, dictrows);
            }

            // The FROM table is always first in _queryTableNames, so its filtered rows seed the
            // join; each later table is joined onto the accumulated result in the order it was
            // added.
            List<int> resultRowNumberList = tableusefulrows[_queryTableNames[0]];
            Dictionary<string, List<int>> tableresultrows = new Dictionary<string, List<int>>();
            int joinNumber = 1;
            tableresultrows.Add(_queryTableNames[0], tableusefulrows[_queryTableNames[0]]);
            for (int ti = 1; ti < _queryTableNames.Length; ti++) //Starts from 1 as 0 is the FROM table while Joined tables start from 1
            {
                // Join types are stored per joined table, so the table at position ti uses entry
                // ti-1; joinNumber counts from 1 in step with ti, matching the
                // _TableJoinTypes.Count recorded by AddJOINColumnLHS when the join's first ON pair
                // was added.
                JoinTypes joinType = _TableJoinTypes[(ti - 1)];
                List<int> singleRow = null;
                List<string> lhsVals = new List<string>();
                resultRowNumberList = new List<int>();

                //Once we have the indexes for the JOIN statement now generate indexes that will give us the row numbers
                var joincolinfo = GetTableColumnNamesInvolvedInJoinNumberPLUSTableAndColumnsOOHS(_queryTableNames[ti], joinNumber);
                List<string> joincols = joincolinfo.Key;
                List<KeyValuePair<string, string>> RHOOHStableandcolumnpairs = joincolinfo.Value;
                // The join columns are reordered by cardinality before the index is fetched, and
                // the other-side table/column pairs are reordered the same way so that each LHS
                // value lines up with its index column.
                int[] indexes = (_dw.GetTable(_queryTableNames[ti]) as ITableInternals).GetColumnArrayIndexesOrderedByColumnCardinality(joincols.ToArray());

                List<string> indexcols = new List<string>();
                List<KeyValuePair<string, string>> indexRHOOHStableandcolumnpairs = new List<KeyValuePair<string, string>>();
                for (int ii=0; ii < indexes.Length; ii++)
                {
                    int ix = indexes[ii];
                    indexcols.Add(joincols[ix]);
                    indexRHOOHStableandcolumnpairs.Add(RHOOHStableandcolumnpairs[ix]);
                }

                IndexTree rhstableindex = (_dw.GetTable(_queryTableNames[ti]) as ITableInternals).GetIndex(indexcols.ToArray());
                // These pairs name the already-joined tables and columns whose values feed the
                // index lookup, in the same order as indexcols.
                List<KeyValuePair<string, string>> lhsTableandColumnList = indexRHOOHStableandcolumnpairs;
                
                Dictionary<string, List<int>> joinresultrows = new Dictionary<string, List<int>>();
                for (int jj = 0; jj < ti; jj++)
                {
                    joinresultrows.Add(_queryTableNames[jj], new List<int>());
                }

                //Get join from the fast lookup table which has been created for the joined RHS table
                Dictionary<int, int> fastlookupJOINRHSTable = fastlookupTableUsefulRows[_queryTableNames[ti]];

                //Iterate through each LHS result row from the previous computed set of results
                for (int i = 0; i < tableresultrows[_queryTableNames[0]].Count; i++)
                {
                    lhsVals.Clear();
                    foreach (KeyValuePair<string, string> tac in lhsTableandColumnList)
                    {
                        //If we detect a left join null insertionpoint which is indicated by a -1 row number we want to break out of this LHS column loop
                        if (tableresultrows[tac.Key][i] == -1)
                        {
                            //By clearing the LHS vals at this point the join of the LHS row (with the NULL row) is looked up with no values
                            lhsVals.Clear();
                            break;
                        }
                        lhsVals.Add((_dw.GetTable(tac.Key) as ITableInternals).GetColumnValueAt(tac.Value, tableresultrows[tac.Key][i]).ToString());
                    }

                    //1. join table using one or more columns as defined in the JOIN statement
                    singleRow = rhstableindex.Find(lhsVals);

                    //2. If left join then insert a NULL (-1)
                    if (singleRow.Count == 0 && joinType == JoinTypes.Left)
                    {
                        singleRow.Add(-1);
                    }

                    if (singleRow.Count > 0)
                    {
                        foreach (int joinedrownumber in singleRow)
                        {
                            // Only RHS rows that passed this table's WHERE and row-number filters
                            // are kept, and the -1 marker of a LEFT JOIN.
                            if (joinedrownumber == -1 || fastlookupJOINRHSTable.ContainsKey(joinedrownumber))
                            {
                                foreach (string tableName in tableresultrows.Keys)
                                {
                                    // Each LHS row is copied once per matching RHS row, so one LHS
                                    // row matching 3 RHS rows yields 3 combined rows.
                                    joinresultrows[tableName].Add(tableresultrows[tableName][i]);
                                }
                                resultRowNumberList.Add(joinedrownumber);
                            }
                        }
                    }
                }

                // The new table's list is added last so that all lists stay the same length for
                // the next join step.
                joinresultrows.Add(_queryTableNames[ti], resultRowNumberList);

                //3. repeat above steps with next set of LHS return rows if there are any
                tableresultrows = joinresultrows;
                joinNumber++;
            }

            /* JOIN end */


            /* GROUP-BY START */

            if (_GROUPBYcolumnNames.Count > 0 || _selectcolumnAggregates.Contains(AggregateTypes.SUM))
            {
                List<object> rowvalues = new List<object>();
                Dictionary<string, KeyValuePair<List<object>, List<int> > > groups = new Dictionary<string, KeyValuePair<List<object>, List<int> > >();
                for (int i = 0; i < resultRowNumberList.Count; i++)
                {
                    rowvalues.Clear();

                    //We get the group by column values for the row in question, taking into consideration possible non
                    //existent rows introduced by the LEFT JOIN

                    for (int ci = 0; ci < _GROUPBYcolumnNames.Count; ci++)
                    {
                        // A group column from a table padded by a LEFT JOIN contributes null
                        // instead of a looked-up value.
                        if (tableresultrows[_GROUPBYcolumnTableNames[ci]][i] == -1)
                        {
                            rowvalues.Add(null);
                        }                            
                        else
                        {
                            rowvalues.Add((_dw.GetTable(_GROUPBYcolumnTableNames[ci]) as ITableInternals).GetColumnValueAt(_GROUPBYcolumnNames[ci], tableresultrows[_GROUPBYcolumnTableNames[ci]][i]));
                        }
                    }

                    string rowvaluesdb = "";
                    foreach (object rv in rowvalues)
                    {
                        // The separator is added only once the key is non-empty, so leading empty
                        // or null values add no separator and keys like ("", "X") and ("X", "")
                        // both become "X".
                        if (!string.IsNullOrEmpty(rowvaluesdb))
                        {
                            rowvaluesdb += "^^^";
                        }
                        // A null adds nothing to the key, so a null and an empty string in the
                        // same position give the same group; for example, values ("A", null) give
                        // the key "A^^^" only when a later value follows.
                        if (rv == null)
                        {
                            rowvaluesdb = rowvaluesdb ?? "";
                        }
                        else
                        {
                            rowvaluesdb += rv.ToString();
                        }
                    }
                    KeyValuePair<List<object>, List<int>> existing;
                    if (!groups.TryGetValue(rowvaluesdb, out existing))
                    {
                        // The list is reused for the next row, but only the key and row indexes of
                        // the group are read later, so sharing it does no harm here.
                        existing = new KeyValuePair<List<object>, List<int>>(rowvalues, new List<int>());
                        groups.Add(rowvaluesdb, existing);
                    }
                    existing.Value.Add(i);
                }


                List<object> logfinalrowvalues = new List<object>();
                foreach (string key in groups.Keys)
                {
                    logfinalrowvalues.Clear();
                    for (int i = 0; i < _selectcolumnNames.Length; i++)
                    {
                        if (_selectcolumnAggregates[i] == AggregateTypes.NONE)
                        {
                            //Add from first row in set
                            int rownumber = groups[key].Value[0];
                            if (tableresultrows[_selectcolumnTableNames[i]][rownumber] == -1)
                            {
                                logfinalrowvalues.Add(null);
                            }
                            else
                            {
                                logfinalrowvalues.Add((_dw.GetTable(_selectcolumnTableNames[i]) as ITableInternals).GetColumnValueAt(_selectcolumnNames[i], tableresultrows[_selectcolumnTableNames[i]][rownumber]));
                            }
                        }
                        if (_selectcolumnAggregates[i] == AggregateTypes.SUM)
                        {
                            double sum = 0;
                            object colval = 0;
                            foreach (int rownumber in groups[key].Value)
                            {
                                if (tableresultrows[_selectcolumnTableNames[i]][rownumber] == -1)
                                {
                                    // Padded LEFT JOIN rows and null values add 0 to the sum.
                                    colval = 0d;
                                }
                                else
                                {
                                    colval = (_dw.GetTable(_selectcolumnTableNames[i]) as ITableInternals).GetColumnValueAt(_selectcolumnNames[i], tableresultrows[_selectcolumnTableNames[i]][rownumber]);
                                    if(colval == null)
                                    {
                                        colval = 0d;
                                    }
                                }

                                // Each value is converted to double, so boxed int or decimal
                                // values are accepted.
                                sum += Convert.ToDouble(colval);
                            }

                            logfinalrowvalues.Add(sum);
                        }
                    }

                    rs.AddRow(logfinalrowvalues.ToArray());
                }

                // The grouped path returns here, so DISTINCT, TOP and literal or template columns
                // are not applied to grouped results.
                rs.SetColumns(_selectcolumnAliases);
                return (IResultSet)rs;
            }

            /* GROUP-BY END */

            //Select the table name and column tags used in the string templates
            List<KeyValuePair<string, string>> tableColumnPairsStringTemplate = GetTableAndColumnPairsUsedForStringTemplates();

            //SELECT COLUMNS FROM TABLES JOINED
            List<object> logTempRowValues = new List<object>();
            for (int i = 0; i < resultRowNumberList.Count; i++)
            {                
                logTempRowValues.Clear();
                for (int ci=0; ci < _selectcolumnNames.Length; ci++)
                {
                    //if select column is a literal we add the literal value and continue skipping the rest of the logic
                    if (_selectcolumnNames[ci] == null)
                    {
                        if (_selectcolumnLiterals[ci] != null)
                        {
                            logTempRowValues.Add(_selectcolumnLiterals[ci]);
                        }
                        else if (_selectcolumnStringTemplates[ci] != null)
                        {
                            //resolve the string template into a literal value by replacing each {table,column} item with the row's value
                            string toreplace = _selectcolumnStringTemplates[ci];
                            foreach (var tccp in tableColumnPairsStringTemplate)
                            {
                                int tablerowindex = tableresultrows[tccp.Key][i];
                                // Placeholders of a table padded by a LEFT JOIN are left
                                // unreplaced in the output text.
                                if (tablerowindex != -1)
                                {
                                    object replaceWithValue = (_dw.GetTable(tccp.Key) as ITableInternals).GetColumnValueAt(tccp.Value, tablerowindex);
                                    string valueToReplaceWith = "";
                                    if (replaceWithValue != null)
                                    {
                                        valueToReplaceWith = replaceWithValue.ToString();
                                    }
                                    // Replace is case-sensitive, while the placeholders were found
                                    // by a case-insensitive search; a placeholder with a different
                                    // case is found but not replaced.
                                    toreplace = toreplace.Replace(GetStringTemplateItem(tccp.Key, tccp.Value), valueToReplaceWith);
                                }
                            }

                            logTempRowValues.Add(toreplace);
                        }
                        else
                        {
                            logTempRowValues.Add(null);
                        }
                    }
                    else if (tableresultrows[_selectcolumnTableNames[ci]][i] == -1)
                    {
                        logTempRowValues.Add(null);
                    }
                    else
                    {
                        logTempRowValues.Add((_dw.GetTable(_selectcolumnTableNames[ci]) as ITableInternals).GetColumnValueAt(_selectcolumnNames[ci], tableresultrows[_selectcolumnTableNames[ci]][i]));
                    }
                }

                if (_DISTINCT)
                {
                    //use a dictionary of rowresults to implement uniqueness
                    valuesString = GetRowValuesAsString(logTempRowValues.ToArray());
                    // A row already seen is skipped before the TOP check, so TOP counts distinct
                    // rows only.
                    if (uniqueValues.ContainsKey(valuesString)) continue;
                    uniqueValues.Add(valuesString, i);
                }

                rs.AddRow(logTempRowValues.ToArray());
                // The limit is checked after each added row, so at most TOP rows are returned.
                if (((IResultSet)rs).Rows.Count == _TOP_N)
                {
                    break;
                }
            }

            rs.SetColumns(_selectcolumnAliases);

            return (IResultSet)rs;
        }

        private string GetStringTemplateItem(string table, string column)
        {
            return "{" + table + "," + column + "}";
        }

        //Select the table name and column tags used in the string templates for a given query. This is used for select columns that use
        //templates
        private List<KeyValuePair<string, string>> GetTableAndColumnPairsUsedForStringTemplates()
        {
            List<KeyValuePair<string, string>> tableColumnPairs = new List<KeyValuePair<string, string>>();

            //First we get all table and column name pairs for the tables involved in this query. Since a template can reference one or more
            //tables and one or more columns within the table.
            Dictionary<string, KeyValuePair<string, string>> filterKeys = new Dictionary<string, KeyValuePair<string, string>>();  //We use this to filter columns that are used multiple times e.g. definition
            foreach (string table in _queryTableNames)
            {
                foreach (string column in _dw.GetTable(table).ColumnNames)
                {
                    tableColumnPairs.Add(new KeyValuePair<string, string>(table, column));
                }
            }

            //we look at the select columns which use the select column templating system e.g. "{tableName,columnName}"
            //We then take the set of all table name - column name pairs generated at the beginning of the method and scan the template and look to see if they are mentioned 
            //by the template. Only those that have been referenced will be selected. Also duplicates need filtering. This keeps the list of returned table column pairs
            //compared to not using this algorithm to somethimg small.
            foreach (string template in _selectcolumnStringTemplates)
            {
                if (template != null)
                {
                    string templateUPPER = template.ToUpper();
                    foreach (KeyValuePair<string, string> tableColumnKeyValue in tableColumnPairs)
                    {
                        if (templateUPPER.Contains(GetStringTemplateItem(tableColumnKeyValue.Key, tableColumnKeyValue.Value).ToUpper()))
                        {
                            // The "|" joined key lets a pair used by several templates be replaced
                            // only once per row.
                            string key = tableColumnKeyValue.Key + "|" + tableColumnKeyValue.Value;
                            if (!filterKeys.ContainsKey(key))
                            {
                                filterKeys.Add(key, tableColumnKeyValue);
                            }
                        }
                    }
                }
            }

            //the filterKeys as values have what we want: the table column pairs used in string templates
            //here we just convert the values Dictionary into a List.
            return filterKeys.Values.ToList();
        }
        public IResultSet Execute()
        {
            //This blocks and deals with multiple tables in the FROM and works with JOINs
            //NOTE: GROUP BY handling is also within this method as well as WHERE handling. WHERE happens before the JOINs and GROUP BY after them,
            //so NULLs returned in left joins are handled correctly. A single-table query with GROUP BY, or with a SUM beside other columns, is grouped there too
            if (_JOINTableNames.Count > 0 || _GROUPBYcolumnNames.Count > 0 || (_selectcolumnNames.Length > 1 && _selectcolumnAggregates.Contains(AggregateTypes.SUM)))
            {
                return ExecuteJOINMultipleWithGROUPBY();
            }

            //If we have a query like SELECT SUM(column) ... WHERE ... then we want to handle this differently to the way we handle a query like
            //SELECT column1, column2, SUM(column3) ..WHERE ... For the second one we dont have special form of internal fast method so we handle this 
            //internally using a less optimised generic way

            IResultSetInternals rs = new ResultSet();
            // The fast SUM path is used only when the query's single select column is a SUM;
            // _SUMcolumnName is set only when SUM adds the first column.
            if (_selectcolumnNames != null && _selectcolumnNames.Length == 1 && _SUMcolumnName != null)
            {
                // The single-table paths pass filter column names without their table names, so a
                // table prefix on a filter is ignored here.
                double sum = _dw.GetTable(_FROMTableName).SUM(_SUMcolumnName, _filterColumnNames.ToArray(), _filterColumnValues.ToArray(), GetAdditionalRowsToFilterForTable(_FROMTableName));
                rs.AddRow(new object[] { sum });
                rs.SetColumns(_selectcolumnAliases);
            }
            else
            {
                Dictionary<string, int> uniqueValues = new Dictionary<string, int>();
                string valuesString = "";
                int[] rowsForTable = GetAdditionalRowsToFilterForTable(_FROMTableName);
                List<List<object>> colvaluelist = _dw.GetTable(_FROMTableName).FilterAndGetColumnsValueList(_filterColumnNames.ToArray(), _filterColumnValues.ToArray(), _selectcolumnNames, rowsForTable);
                // Indexing the first column list throws when no columns are returned, so at least
                // one select column is required.
                int topN = colvaluelist[0].Count;

                if (_TOPN > 0)
                {
                    topN = _TOPN;
                }

                for (int i = 0; i < colvaluelist[0].Count; i++)
                {
                    List<object> logTempRowValues = new List<object>();
                    for (int j = 0; j < colvaluelist.Count; j++)
                    {
                        logTempRowValues.Add(colvaluelist[j][i]);
                    }
                    
                    if (_DISTINCT)
                    {
                        //use a dictionary of rowresults to implement uniqueness
                        valuesString = GetRowValuesAsString(logTempRowValues.ToArray());
                        if (uniqueValues.ContainsKey(valuesString)) continue;
                        uniqueValues.Add(valuesString, i);
                    }

                    rs.AddRow(logTempRowValues.ToArray());
                    // With no TOP set, topN equals the row count and the loop simply ends; with
                    // DISTINCT, fewer rows may be added.
                    if (((IResultSet)rs).Rows.Count == topN)
                    {
                        break;
                    }
                }

                rs.SetColumns(_selectcolumnAliases);
            }

            return (IResultSet)rs;
        }

        /// <summary>
        /// Returns the row-number list for a TABLEROWNUMBERS filter on the table, matched
        /// case-insensitively, or null when the table has none.
        /// </summary>
        private int[] GetAdditionalRowsToFilterForTable(string tableName)
        {
            if (_TablesForWhichToFilterByRowNumbers.Count == 0 || string.IsNullOrEmpty(tableName))
                return null;

            int[] rows = null;
            string tableNameUPPER = tableName.ToUpper();
            if (_TablesForWhichToFilterByRowNumbers.Contains(tableNameUPPER))
            {
                // Tables and row lists are stored in pairs, so the table's position finds its
                // rows; this only holds when each table call is paired with a rows call.
                rows = _RowsForTablesForWhichToFilterByRowNumbers[_TablesForWhichToFilterByRowNumbers.IndexOf(tableNameUPPER)];
            }

            return rows;
        }
    }
}

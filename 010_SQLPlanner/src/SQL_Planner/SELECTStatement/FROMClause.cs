/*
 * Holds the parsed FROM parts, a FIRSTTABLE followed by IJOIN patterns, and derives from them the
 * tables, the fields the joins use, and the clause text. The list passed in is kept by reference
 * and handed out as is by Items, so later changes to it show up in every property and in ToString.
 * ToString reads the join style and execution context from static Utilities state, so the text it
 * builds depends on that state at the moment of the call.
 */
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace SQL_Planner.SELECTStatement
{
    public class FROMClause
    {
        // Member Variables
        List<ISQLPatternEater> _FROMparts = null;

        // Constructors

        public FROMClause(List<ISQLPatternEater> FROMParts)
        {
            _FROMparts = FROMParts;
        }

        // Properties

        public bool UseOJEscape { get; set; }

        public List<ISQLPatternEater> Items
        {
            get
            {
                return _FROMparts;
            }
        }

        /// <summary>
        /// Every part that is not exactly a FIRSTTABLE is cast to IJOIN, so the list must hold only
        /// those two kinds; the result keeps list order, one table per part.
        /// </summary>
        public List<TABLESPECIFIER> Tables
        {
            get
            {
                List<TABLESPECIFIER> retVal = new List<TABLESPECIFIER>();
                foreach (ISQLPatternEater patt in _FROMparts)
                {
                    if (patt.GetType() == typeof(FIRSTTABLE))
                    {
                        retVal.Add(((FIRSTTABLE)patt).Table);
                    }
                    else
                    {
                        retVal.Add(((IJOIN)patt).Table);
                    }
                }
                return retVal;
            }
        }

        /// <summary>
        /// Only IJOIN parts add fields, so a FIRSTTABLE contributes nothing. Fields are compared by
        /// table and field name ignoring case and the first occurrence is kept, so T.ID followed by
        /// t.id yields just T.ID.
        /// </summary>
        public List<TABLEFIELDSPECIFIER> FieldsInvolved
        {
            get
            {
                List<TABLEFIELDSPECIFIER> retVal = new List<TABLEFIELDSPECIFIER>();
                foreach (ISQLPatternEater patt in this._FROMparts)
                {
                    if (patt is IJOIN)
                    {
                        foreach (TABLEFIELDSPECIFIER tbl in (patt as IJOIN).FieldsInvolved)
                        {
                            bool found = false;
                            foreach (TABLEFIELDSPECIFIER addedTbl in retVal)
                            {
                                if ((addedTbl.TableName.ToUpper() == tbl.TableName.ToUpper()) &&
                                    (addedTbl.FieldName.ToUpper() == tbl.FieldName.ToUpper()))
                                {
                                    found = true;
                                    break;
                                }
                            }
                            if (!found)
                            {
                                retVal.Add(tbl);
                            }
                        }
                    }
                }
                return retVal;
            }
        }

        // Methods

        public override string ToString()
        {
            // Writes the whole FROM clause, because a null stop table matches none of the tables.
            return ToString(null, null);
        }

        /// <summary>
        /// Writes the FROM clause up to and including the first table matching upToTable (and its
        /// alias when one is given). Later tables are left out. With no match, or a null
        /// upToTable, all tables are written.
        /// </summary>
        public string ToString(string upToTable, string upToTableAlias)
        {
            string retVal = "";
            string prependClassicJoin = "";
            string joinStringBuff = "";
            // Becomes true after the first join, so each later join first wraps everything written
            // so far in parentheses. For A joined to B and then C, the text grows as A, then A
            // plus B's join text, then (A plus B's join text) plus C's join text.
            bool prependOpenParens = false;
            // Counts the tables written before the loop stops; the {oj } wrapper is added only
            // when this count exceeds one.
            int numTablesSpanned = 0;
            foreach (ISQLPatternEater pattern in _FROMparts)
            {
                string tableName = "";
                string tableNameAlias = "";
                if (pattern.GetType() == typeof(FIRSTTABLE))
                {
                    tableName = ((FIRSTTABLE)pattern).Table.TableName;
                    tableNameAlias = ((FIRSTTABLE)pattern).Table.AliasName;

                    // In the old join style in the native context, tables are listed
                    // comma-separated with no join syntax. Otherwise they are chained with join
                    // text. The same test must hold at the end to pick which buffer is used.
                    if (Utilities.IsOldSQLJoinStyle() && Utilities.CurrentSQLExecutionContext == Utilities.SQLExecutionContext.Native)
                    {
                        if (prependClassicJoin != "")
                        {
                            prependClassicJoin += ",";
                        }
                        prependClassicJoin += Utilities.WrapSQLTableOrField(tableName);
                        if (!string.IsNullOrEmpty(tableNameAlias))
                        {
                            prependClassicJoin += " AS " + Utilities.WrapSQLTableOrField(tableNameAlias);
                        }
                    }
                    else
                    {
                        joinStringBuff += Utilities.WrapSQLTableOrField(tableName);
                        if (!string.IsNullOrEmpty(tableNameAlias))
                        {
                            joinStringBuff += " AS " + Utilities.WrapSQLTableOrField(tableNameAlias);
                        }
                    }

                    // increment the count of tables
                    numTablesSpanned++;
                }
                else
                {
                    tableName = ((IJOIN)pattern).Table.TableName;
                    tableNameAlias = ((IJOIN)pattern).Table.AliasName;
                    // In the comma-listed style a join adds only its table name and alias, and the
                    // join's own ToString text is not written.
                    if (Utilities.IsOldSQLJoinStyle() && Utilities.CurrentSQLExecutionContext == Utilities.SQLExecutionContext.Native)
                    {
                        if (prependClassicJoin != "")
                        {
                            prependClassicJoin += ",";
                        }
                        prependClassicJoin += Utilities.WrapSQLTableOrField(tableName);
                        if (!string.IsNullOrEmpty(tableNameAlias))
                        {
                            prependClassicJoin += " AS " + Utilities.WrapSQLTableOrField(tableNameAlias);
                        }
                    }
                    else
                    {
                        // now wrap the previous joins in parentheses
                        if (prependOpenParens)
                        {
                            joinStringBuff = "(" + joinStringBuff + ")";
                        }
                        joinStringBuff += ((IJOIN)pattern).ToString();
                    }
                    numTablesSpanned++;
                    prependOpenParens = true;
                }
                // The stop test runs after the current table has been written, so the matching
                // table is kept in the result and only later tables are dropped. Table names are
                // compared ignoring case.
                if (upToTable != null && tableName.ToUpper() == upToTable.ToUpper())
                {
                    // With no alias to match, the first table with that name stops the loop. With
                    // an alias, a table that has none compares as empty and never stops it, so
                    // upToTable A with alias x passes over a plain A and stops at A AS X.
                    if (string.IsNullOrEmpty(upToTableAlias))
                    {
                        break;
                    }
                    else if (upToTableAlias.ToUpper() == (string.IsNullOrEmpty(tableNameAlias) ? "" : tableNameAlias.ToUpper()))
                    {
                        break;
                    }
                }
            }
            if (Utilities.IsOldSQLJoinStyle() && Utilities.CurrentSQLExecutionContext == Utilities.SQLExecutionContext.Native)
            {
                retVal = "FROM " + prependClassicJoin;
            }
            else
            {
                // With UseOJEscape and two or more tables the chain is written inside {oj ...}. A
                // single table is written bare, and an empty list gives just FROM followed by a
                // space.
                retVal = "FROM " + ((this.UseOJEscape && numTablesSpanned > 1) ? "{oj " : "") + joinStringBuff + ((this.UseOJEscape && numTablesSpanned > 1) ? "}" : "");
            }
            return retVal;
        }
    }
}

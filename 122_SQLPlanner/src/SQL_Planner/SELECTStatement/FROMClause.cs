/*
 * Renders and inspects the FROM part of a parsed SELECT, working from an ordered list of pattern
 * parts. A part whose type is exactly FIRSTTABLE is read as a starting table, and every other part
 * is cast to IJOIN. Tables and FieldsInvolved walk that list to report the tables in order and the
 * distinct fields the joins use. ToString builds the FROM text in one of two shapes, chosen from
 * the shared Utilities settings at call time. One is a comma list of tables for old-style joins
 * under SQL Server. The other is nested explicit joins, optionally wrapped in an ODBC {oj }
 * escape. ToString can also stop after a given table to render only a prefix of the list.
 */
using System;
using System.Collections.Generic;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns.DatabasePatterns;

namespace SQL_Planner.SELECTStatement
{
    public class FROMClause
    {
        /// <summary>
        /// Ordered parts. Tables and ToString cast every part that is not exactly a FIRSTTABLE to
        /// IJOIN, so a part of any other type makes them throw an InvalidCastException.
        /// </summary>
        private List<ISQLPatternEater> _FROMparts;

        /// <summary>
        /// Has an effect only in the explicit-join shape of ToString, and only when more than one
        /// table was rendered before stopping.
        /// </summary>
        public bool UseOJEscape { get; set; }

        public FROMClause(List<ISQLPatternEater> FROMParts)
        {
            // The list is stored as given, so Items hands back the same instance, and changes made
            // through it show up in later renders.
            _FROMparts = FROMParts;
        }

        public List<ISQLPatternEater> Items
        {
            get { return _FROMparts; }
        }

        /// <summary>
        /// Returns the FROM tables in order
        /// </summary>
        public List<TABLESPECIFIER> Tables
        {
            get
            {
                List<TABLESPECIFIER> tables = new List<TABLESPECIFIER>();
                foreach (ISQLPatternEater fp in _FROMparts)
                {
                    // The check compares exact types, so a subclass of FIRSTTABLE would fall into
                    // the IJOIN branch.
                    if (fp.GetType() == typeof(SQL_Patterns.FIRSTTABLE))
                    {
                        tables.Add(((SQL_Patterns.FIRSTTABLE)fp).Table);
                    }
                    else
                    {
                        tables.Add(((IJOIN)fp).Table);
                    }
                }
                return tables;
            }
        }

        /// <summary>
        /// returns a list of FROM fields that are involved in all join statements
        /// </summary>
        public List<TABLEFIELDSPECIFIER> FieldsInvolved
        {
            get
            {
                List<TABLEFIELDSPECIFIER> fieldsInvolved = new List<TABLEFIELDSPECIFIER>();

                foreach (ISQLPatternEater fp in _FROMparts)
                {
                    // Only join parts contribute fields. The starting table adds nothing, so a
                    // FROM list with no joins yields an empty list.
                    if (fp is IJOIN)
                    {
                        foreach (TABLEFIELDSPECIFIER t in (fp as IJOIN).FieldsInvolved)
                        {
                            bool bFound = false;
                            foreach (TABLEFIELDSPECIFIER t2 in fieldsInvolved)
                            {
                                // Duplicates are matched on table and field name, ignoring case,
                                // and the first one seen is kept. For example, Orders.ID followed
                                // by ORDERS.id gives one entry.
                                if (t2.TableName.ToUpper() == t.TableName.ToUpper() && t2.FieldName.ToUpper() == t.FieldName.ToUpper())
                                {
                                    bFound = true;
                                    break;
                                }
                            }
                            if (!bFound) { fieldsInvolved.Add(t); }
                        }

                    }
                }

                return fieldsInvolved;
            }
        }

        public override string ToString()
        {
            // Renders the whole list, because a null stop table matches none of the parts.
            return ToString(null, null);
        }

        /// <summary>
        /// Renders parts up to and including the first table matching upToTable, ignoring case.
        /// When upToTableAlias is given, the alias must match as well. A null upToTable renders every part.
        /// </summary>
        public string ToString(string upToTable, string upToTableAlias)
        {

            string s = "";

            string fromString = "";
            string legacyFromString = "";
            // Becomes true after the first join, so each later join wraps everything rendered so
            // far in parentheses.
            bool isJoinedTable = false;

            // Counts every table part appended before the loop stops, including the stop table
            // itself. The {oj } escape uses this count.
            int SQLTableCount = 0;

            foreach (ISQLPatternEater p in _FROMparts)
            {
                string tableName = "";
                string tableAlias = "";
                if (p.GetType() == typeof(SQL_Patterns.FIRSTTABLE))
                {
                    tableName = ((SQL_Patterns.FIRSTTABLE)p).Table.TableName;

                    tableAlias = ((SQL_Patterns.FIRSTTABLE)p).Table.AliasName;

                    // Legacy style emits only table names and aliases, comma separated. Join parts
                    // do not add their own text in this branch.
                    if (Utilities.IsOldSQLJoinStyle() 
                        && Utilities.CurrentSQLExecutionContext == SQLExecutionContext.SQLServer)
                    {
                        if (legacyFromString != "")
                        {
                            legacyFromString += ",";
                        }
                        legacyFromString += Utilities.WrapSQLTableOrField(tableName);

                        if (!string.IsNullOrEmpty(tableAlias))
                        {
                            legacyFromString += " AS " + Utilities.WrapSQLTableOrField(tableAlias);
                        }
                    }
                    else
                    {
                        // The starting table is appended without a separator, so the text depends
                        // on it coming first in the list.
                        fromString += Utilities.WrapSQLTableOrField(tableName);

                        if (!string.IsNullOrEmpty(tableAlias))
                        {
                            fromString += " AS " + Utilities.WrapSQLTableOrField(tableAlias);
                        }
                    }
                    SQLTableCount++;
                }
                else
                {
                    tableName = ((IJOIN)p).Table.TableName;
                    tableAlias = ((IJOIN)p).Table.AliasName;

                    if (Utilities.IsOldSQLJoinStyle() 
                        && Utilities.CurrentSQLExecutionContext == SQLExecutionContext.SQLServer)
                    {
                        if (legacyFromString != "")
                        {
                            legacyFromString += ",";
                        }
                        legacyFromString += Utilities.WrapSQLTableOrField(tableName);
                        if (!string.IsNullOrEmpty(tableAlias))
                        {
                            legacyFromString += " AS " + Utilities.WrapSQLTableOrField(tableAlias);
                        }
                    }
                    else
                    {
                        // The nesting is built to the left. For parts A, join B, join C, join D
                        // the text grows as A, then AjB, then (AjB)jC, then ((AjB)jC)jD, where jX
                        // stands for the join part's own text.
                        if (isJoinedTable)
                        {
                            fromString = "(" + fromString + ")";
                        }

                        fromString += p.ToString();
                    }
                    SQLTableCount++;
                    isJoinedTable = true;
                }

                // The stop check runs after the part has been appended, so the matching table is
                // part of the output. When a name matches but the aliases differ, the loop keeps
                // looking for a later part.
                if (upToTable != null && tableName.ToUpper() == upToTable.ToUpper())
                {
                    if (string.IsNullOrEmpty(upToTableAlias))
                    {
                        break;
                    }
                    else if (upToTableAlias.ToUpper() == (string.IsNullOrEmpty(tableAlias) ? "" : tableAlias.ToUpper()))
                    {
                        break;
                    }
                }

            }

            if (Utilities.IsOldSQLJoinStyle()
                && Utilities.CurrentSQLExecutionContext == SQLExecutionContext.SQLServer)
            {
                s = "FROM " + legacyFromString;
            }
            else
            {
                string OJEscapeStart = "";
                string OJEscapeEnd = "";

                // The escape is added only when at least two tables were rendered. For example,
                // stopping at the starting table gives just FROM followed by that table.
                if (UseOJEscape
                    && SQLTableCount > 1)
                {
                    OJEscapeStart = "{oj ";
                    OJEscapeEnd = "}";
                }

                s = "FROM " + OJEscapeStart + fromString + OJEscapeEnd;
            }

            return s;
        }
    }
}

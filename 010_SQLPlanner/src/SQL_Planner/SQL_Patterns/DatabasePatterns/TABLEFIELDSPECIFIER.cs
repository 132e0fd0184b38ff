/*
 * Represents one column reference, table.field or connection.table.field, used as an operand and
 * as an argument by other patterns. TryEatTableField reads it from a token list at a given offset
 * and fills ConnectionID, TableName and FieldName. ToString writes it back, either through a
 * caller's renamer or as wrapped table and field names with an optional alias. TryEat and
 * TryEatMixed throw, so instances are filled either by TryEatTableField or by setting the
 * properties directly, as AGGREGATE does.
 */
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Token_Types;
using SQL_Planner.SQL_Token_Types.Literals;
using SQL_Planner.SQL_Token_Types.Unknown;
using System;
using System.Collections.Generic;

namespace SQL_Planner.SQL_Patterns.DatabasePatterns
{
    public class TABLEFIELDSPECIFIER : ISQLPatternEater, IArgument, IOperand
    {
        public string ConnectionID { get; set; }
        public string TableName { get; set; }
        public string FieldName { get; set; }
        public string Alias { get; set; }

        /// <summary>
        /// Matches at position itsp, not at the start of the list. The two-part form is tried
        /// first, and the form with a leading number is tried only when the two-part form fails.
        /// </summary>
        public PatternEatResult TryEatTableField(List<ISQLEater> sqlParts, int itsp)
        {
            // is it ConnectionID.Table.Field or Table.Field
            bool isTableField = false;
            bool isConnIDTableField = false;

            PatternEatResult per = new PatternEatResult();
            per.AteSomething = false;
            per.AtePortion = new List<ISQLEater>();
            per.OriginalBeforEat = new List<ISQLEater>();
            per.PatternEater = this;
            per.Remaining = new List<ISQLEater>();

            Type[] ptn_Table_Field =
                                    {
                                        typeof(UNKOWNWord),
                                        typeof(Period),
                                        typeof(UNKOWNWord)                                        
                                    };
            isTableField = Utilities.DoesSQLPatternMatch2(ptn_Table_Field, sqlParts, itsp);

            Type[] ptn_conn_Table_Field =
                                    {
                                        typeof(NumberLiteral),
                                        typeof(Period),
                                        typeof(UNKOWNWord),
                                        typeof(Period),
                                        typeof(UNKOWNWord)                                        
                                    };

            if (!isTableField) isConnIDTableField = Utilities.DoesSQLPatternMatch2(ptn_conn_Table_Field, sqlParts, itsp);
            if (isTableField || isConnIDTableField)
            {                

                int i = 0;
                per.AteSomething = true;

                Type[] matchType = null;
                if (isTableField)
                {
                    matchType = ptn_Table_Field;
                    // Text comes from fixed offsets past itsp. For table.field, the words are at
                    // itsp and itsp+2. When a number leads, the words are at itsp+2 and itsp+4.
                    // Example with itsp 1 and tokens x 3 . t . f: ConnectionID is 3, TableName t
                    // and FieldName f.
                    TableName = sqlParts[itsp].AtePortion;
                    FieldName = sqlParts[2 + itsp].AtePortion;
                    

                }
                else if (isConnIDTableField)
                {
                    matchType = ptn_conn_Table_Field;
                    ConnectionID = sqlParts[itsp].AtePortion;
                    TableName = sqlParts[2 + itsp].AtePortion;
                    FieldName = sqlParts[4 + itsp].AtePortion;
                }


                // AtePortion takes the matched tokens from itsp on, and Remaining takes what
                // follows them. OriginalBeforEat also starts at itsp, so tokens before the offset
                // appear in none of the lists. In the example above, AtePortion and
                // OriginalBeforEat both cover indices 1 to 5 and Remaining is empty.
                i = 0;
                for (; i < matchType.Length; i++)
                {
                    per.AtePortion.Add(sqlParts[i + itsp]);
                }
                i = matchType.Length + itsp;
                for (; i < sqlParts.Count; i++)
                {
                    per.Remaining.Add(sqlParts[i]);
                }

                i = itsp;
                for (; i < sqlParts.Count; i++)
                {
                    per.OriginalBeforEat.Add(sqlParts[i]);
                }
                this.AtePortion = per.AtePortion;
            }

            return per;

        }

        public List<ISQLEater> AtePortion { get; set; }

        public PatternEatResult TryEat(List<ISQLEater> sqlParts)
        {
            throw new NotSupportedException();

        }

        public override string ToString()
        {
            return this.ToString(null);
        }
        public string ToString(Utilities.Renamer renamer)
        {
            // A non-null renamer decides the whole output, alias included.
            if (renamer != null)
            {
                return renamer(this);
            }
            // The alias is dropped when it is empty or in the worker database context; ConnectionID is
            // never written back.
            return Utilities.WrapSQLTableOrField(TableName) + "." +
                       Utilities.WrapSQLTableOrField(FieldName) +
                       ((string.IsNullOrEmpty(Alias) || Utilities.CurrentSQLExecutionContext == Utilities.SQLExecutionContext.WorkerDB) ? "" : " AS " + Alias);
        }

        public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
        {
            throw new NotSupportedException();
        }

        public List<TABLEFIELDSPECIFIER> FieldsInvolved {get {
                // A new list holding only this instance is built on every read.
                return new List<TABLEFIELDSPECIFIER>() { this };
            } set { throw new NotSupportedException(); }}
    }
}

/*
 * Helpers shared by the LEFT, INNER and RIGHT join patterns. TryGetJoin matches a mixed list of
 * tokens and already-built patterns against fixed JOIN layouts, and fills in the join's table,
 * alias, optional connection ID, condition and consumed parts. TryEat runs that match from the
 * start of a token list and splits the list into eaten and remaining parts. ToString writes a
 * filled join back as SQL, and FieldsInvolved collects the fields named in its condition.
 */
using System;
using System.Collections.Generic;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns;
using SQL_Planner.SQL_Token_Types.Unknown;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using ADODB;
using System.Windows.Forms;
using SQL_Planner.SQL_Token_Types.Keywords;

namespace SQL_Planner
{
    class modJOIN
    {
        /// <summary>
        /// Only top-level parts whose exact type is CONDITION are read, and each side adds its
        /// fields when it is an ISQLPatternEater. A field named on both sides appears twice.
        /// </summary>
        public static List<TABLEFIELDSPECIFIER> FieldsInvolved(IJOIN join)
        {
            List<TABLEFIELDSPECIFIER> ans = new List<TABLEFIELDSPECIFIER>();
            foreach (object part in join.JoinConditionContainer.Parts)
            {
                if (part.GetType()==typeof(CONDITION))
                {
                    CONDITION con = (CONDITION)part;
                    if (con.LHS is ISQLPatternEater)
                    {
                        ans.AddRange((con.LHS as ISQLPatternEater).FieldsInvolved);
                    }
                    if (con.RHS is ISQLPatternEater)
                    {
                        ans.AddRange((con.RHS as ISQLPatternEater).FieldsInvolved);
                    }
                }
            }
            return ans;
        }

        /// <summary>
        /// Produces text with a leading space, in the form LEFT JOIN table AS alias ON condition,
        /// where the condition comes from the container through the given renamer. The AS part is
        /// left out when the alias is null or empty.
        /// </summary>
        public static string ToString(IJOIN join, Utilities.Renamer renamer)
        {
            string start = "";
            // Types are compared exactly, so any other IJOIN, including a subclass of these three,
            // throws.
            if (join.GetType() == typeof(SQL_Patterns.LEFTJOIN))
            {
                start = " LEFT";
            }
            else if (join.GetType() == typeof(SQL_Patterns.INNERJOIN))
            {
                start = " INNER";
            }
            else if (join.GetType() == typeof(SQL_Patterns.RIGHTJOIN))
            {
                start = " RIGHT";
            }
            else
            {
                throw new Exception("Unhandled join type " + join.GetType().ToString());

            }
            start = start + " JOIN " + Utilities.WrapSQLTableOrField(join.Table.TableName) + (string.IsNullOrEmpty(join.Table.AliasName) ? "" : " AS " + Utilities.WrapSQLTableOrField(join.Table.AliasName)) + " ON ";

            start += join.JoinConditionContainer.ToString(renamer);
            return start;
        }


        /// <summary>
        /// Token-list form of TryGetJoin: the tokens are matched from their start.
        /// </summary>
        public static PatternEatResult TryEat(IJOIN patternEater, string JOINType, List<ISQLEater> sqlParts)
        {
            // Starts as a no-match result in which the whole list remains.
            PatternEatResult result = new PatternEatResult { PatternEater = patternEater, OriginalBeforEat = sqlParts, AtePortion = new List<ISQLEater>(), Remaining = sqlParts };
            // On success, the count of consumed parts, whitespace included, decides where the list
            // is split.
            if (TryGetJoin(patternEater, JOINType, sqlParts.ConvertAll(part => (object)part), null, 0))
            {
                result.AteSomething = true;
                result.AtePortion = sqlParts.GetRange(0, patternEater.ConsumedParts.Count);
                result.Remaining = sqlParts.GetRange(patternEater.ConsumedParts.Count, sqlParts.Count - patternEater.ConsumedParts.Count);
            }
            return result;
        }

        /// <summary>
        /// Matches one JOIN clause at index itsp and returns whether it matched; when no layout
        /// matches, Parts is still set, to an empty list. The layouts expect a CONDITIONCONTAINER
        /// after ON, so conditions must already be grouped into patterns.
        /// </summary>
        public static bool TryGetJoin(IJOIN patternEater, string JOINType, List<object> tokensOrPatterns, object leftNeighbour, int itsp)
        {
            List<object> EatenParts = new List<object>();
            bool CrossDatabaseJoin = false;
            bool HasAlias = false;
            Type[] p = null;
            Type[] q = null;
            Type[] r = null;
            Type[] s = null;
            Type[] p2 = null;
            Type JOINEaterType = null;
            if (JOINType == "INNER")
            {
                JOINEaterType = typeof(SQL_Planner.SQL_Token_Types.Keywords.INNER);
            }
            if (JOINType == "LEFT")
            {
                JOINEaterType = typeof(SQL_Planner.SQL_Token_Types.Keywords.LEFT);
            }
            if (JOINType == "RIGHT")
            {
                JOINEaterType = typeof(SQL_Planner.SQL_Token_Types.Keywords.RIGHT);
            }
            // Four layouts, tried in order: p is keyword JOIN table AS alias ON condition, and q
            // is the same without the alias. r and s are p and q with the table written as number,
            // period, name, where the number is read as a connection ID.
            p = new Type[]{JOINEaterType,typeof(WhiteSpaceSequence),typeof(SQL_Planner.SQL_Token_Types.Keywords.JOIN),typeof(WhiteSpaceSequence),typeof(UNKOWNWord),typeof(WhiteSpaceSequence),typeof(SQL_Planner.SQL_Token_Types.Keywords.AS),
                typeof(WhiteSpaceSequence),typeof(UNKOWNWord),typeof(WhiteSpaceSequence),typeof(SQL_Planner.SQL_Token_Types.Keywords.ON),typeof(CONDITIONCONTAINER)};


            q = new Type[]{JOINEaterType,typeof(WhiteSpaceSequence),typeof(SQL_Planner.SQL_Token_Types.Keywords.JOIN),typeof(WhiteSpaceSequence),typeof(UNKOWNWord),typeof(WhiteSpaceSequence),typeof(SQL_Planner.SQL_Token_Types.Keywords.ON),typeof(CONDITIONCONTAINER)};
            r = new Type[] { JOINEaterType, typeof(WhiteSpaceSequence), typeof(SQL_Planner.SQL_Token_Types.Keywords.JOIN), typeof(WhiteSpaceSequence), typeof(SQL_Planner.SQL_Token_Types.Literals.NumberLiteral), typeof(Period), typeof(UNKOWNWord), typeof(WhiteSpaceSequence), typeof(SQL_Planner.SQL_Token_Types.Keywords.AS), typeof(WhiteSpaceSequence), typeof(UNKOWNWord), typeof(WhiteSpaceSequence), typeof(SQL_Planner.SQL_Token_Types.Keywords.ON), typeof(CONDITIONCONTAINER) };
            s = new Type[] { JOINEaterType, typeof(WhiteSpaceSequence), typeof(SQL_Planner.SQL_Token_Types.Keywords.JOIN), typeof(WhiteSpaceSequence), typeof(SQL_Planner.SQL_Token_Types.Literals.NumberLiteral), typeof(Period), typeof(UNKOWNWord), typeof(WhiteSpaceSequence), typeof(SQL_Planner.SQL_Token_Types.Keywords.ON), typeof(CONDITIONCONTAINER) };
            p2 = null;
            if (Utilities.DoesMixedSQLPatternMatch(p,tokensOrPatterns,itsp))
            {
                p2 = p;
                HasAlias = true;
            }
            else if (Utilities.DoesMixedSQLPatternMatch(q, tokensOrPatterns, itsp))
            {
                p2 = q;
            }
            else if (Utilities.DoesMixedSQLPatternMatch(r, tokensOrPatterns, itsp))
            {
                CrossDatabaseJoin = true;
                HasAlias = true;
                p2 = r;
            }
            else if (Utilities.DoesMixedSQLPatternMatch(s, tokensOrPatterns, itsp))
            {
                CrossDatabaseJoin = true;
                p2 = s;
            }



            if (p2 != null)
            {
                int JOINTABLE_OFFSET;
                // ConsumedParts gets every matched element, while Parts gets only the
                // non-whitespace ones.
                for (int k = 0; k < p2.Length; k++)
                {
                    patternEater.ConsumedParts.Add(tokensOrPatterns[k + itsp]);
                    if (tokensOrPatterns[k + itsp].GetType() != typeof(WhiteSpaceSequence))
                    {
                        EatenParts.Add(tokensOrPatterns[k + itsp]);
                    }

                }

                {
                    patternEater.Table = new TABLESPECIFIER();
                    // Offsets follow the layouts: the table is at 4, or at 6 after a number and
                    // period, and the condition is at 7 plus the offset. For r the offset is 2 and
                    // then 6, so the alias is read at 10 and the condition at 13.
                    JOINTABLE_OFFSET = 0;
                    if (CrossDatabaseJoin)
                    {
                        patternEater.Table.ConnectionID = (tokensOrPatterns[itsp + 4] as SQL_Planner.SQL_Token_Types.Literals.NumberLiteral).AtePortion;
                        JOINTABLE_OFFSET = 2;

                    }
                    patternEater.Table.TableName = (tokensOrPatterns[itsp + 4+ JOINTABLE_OFFSET] as UNKOWNWord).AtePortion;

                    if (HasAlias)
                    {
                        patternEater.Table.AliasName = (tokensOrPatterns[itsp + 8 + JOINTABLE_OFFSET] as UNKOWNWord).AtePortion;
                        JOINTABLE_OFFSET = JOINTABLE_OFFSET + 4;

                    }
                    patternEater.JoinConditionContainer = tokensOrPatterns[itsp + 7 + JOINTABLE_OFFSET] as CONDITIONCONTAINER;

                    

                }
                
            }
            patternEater.Parts = EatenParts;
            // True exactly when a layout matched, since every layout contains non-whitespace
            // elements.
            return EatenParts.Count > 0;
        }
    }
}

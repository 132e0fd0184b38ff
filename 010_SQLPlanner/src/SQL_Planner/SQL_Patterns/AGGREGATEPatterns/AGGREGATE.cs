/*
 * Recognises a single-argument aggregate call (SUM, AVG, MIN or MAX) and writes it back as SQL.
 * TryEat works on a flat token list and accepts only the shape func ( table . field ), building a
 * TABLEFIELDSPECIFIER as the argument. TryEatMixed works on a mixed list of tokens and
 * already-built patterns, skips whitespace and accepts any IOperand between the brackets. Both
 * leave the matched pieces in Parts and the argument in Argument. ToString and FieldsInvolved read
 * those, so one of the two eat methods must succeed before either is used.
 */
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using SQL_Planner.SQL_Token_Types;
using SQL_Planner.SQL_Token_Types.Aggregate_Functions;
using SQL_Planner.SQL_Token_Types.Unknown;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

namespace SQL_Planner.SQL_Patterns.AGGREGATEPatterns
{
    public class AGGREGATE : ISQLPatternEater, IFunction
    {
        public AGGREGATE()
        {
            // ConsumedParts starts empty and in this class only TryEatMixed appends to it, so it
            // grows across calls on the same instance.
            this.ConsumedParts = new List<object>();
        }
        public List<object> ConsumedParts { get; set; }

        public List<object> Parts { get; set; }
        /// <summary>
        /// Set only by TryEat, from the pattern that matched; TryEatMixed leaves it unchanged.
        /// </summary>
        public AGGREGATETypes Type { get; set; }
        public ISQLPatternEater Argument { get; set; }

        public List<ISQLEater> AtePortion { get; set; }

        public enum AGGREGATETypes { SUM = 1, AVERAGE = 2, MIN = 3, MAX = 4}

        public PatternEatResult TryEat(List<ISQLEater> sqlParts)
        {
            PatternEatResult per = new PatternEatResult();            
            per.AteSomething = false;
            per.AtePortion = new List<ISQLEater>();
            per.OriginalBeforEat = new List<ISQLEater>();
            per.PatternEater = this;
            per.Remaining = new List<ISQLEater>();

            bool isTableField = false;
            Type[] matchType = null;
                                
            // Each pattern is six tokens: aggregate keyword, open bracket, table word, period,
            // field word and close bracket. The four patterns differ only in the first type.
            Type[] ptn_aggregate_Table_Field =
                                    {
                                        typeof(SQL_Token_Types.Aggregate_Functions.SUM),
                                        typeof(OpenRoundBracket),
                                        typeof(UNKOWNWord),
                                        typeof(Period),
                                        typeof(UNKOWNWord),                                        
                                        typeof(CloseRoundBracket)
                                    };
            Type[] ptn_aggregateAVG_Table_Field =
                                    {
                                        typeof(SQL_Token_Types.Aggregate_Functions.AVG),
                                        typeof(OpenRoundBracket),
                                        typeof(UNKOWNWord),
                                        typeof(Period),
                                        typeof(UNKOWNWord),                                        
                                        typeof(CloseRoundBracket)
                                    };
            Type[] ptn_aggregateMIN_Table_Field =
                                    {
                                        typeof(SQL_Token_Types.Aggregate_Functions.MIN),
                                        typeof(OpenRoundBracket),
                                        typeof(UNKOWNWord),
                                        typeof(Period),
                                        typeof(UNKOWNWord),                                        
                                        typeof(CloseRoundBracket)
                                    };
            Type[] ptn_aggregateMAX_Table_Field =
                                    {
                                        typeof(SQL_Token_Types.Aggregate_Functions.MAX),
                                        typeof(OpenRoundBracket),
                                        typeof(UNKOWNWord),
                                        typeof(Period),
                                        typeof(UNKOWNWord),                                        
                                        typeof(CloseRoundBracket)

                                    };
            // The checks run in turn, and a later match overwrites the Type and matchType set by
            // an earlier one.
            if (Utilities.DoesSQLPatternMatch(ptn_aggregate_Table_Field, sqlParts))
            {
                Type = AGGREGATETypes.SUM;
                matchType = ptn_aggregate_Table_Field;
                isTableField = true;
            }
            
            if (Utilities.DoesSQLPatternMatch(ptn_aggregateAVG_Table_Field, sqlParts))
            {
                Type = AGGREGATETypes.AVERAGE;
                matchType = ptn_aggregateAVG_Table_Field;
                isTableField = true;
            }

            if (Utilities.DoesSQLPatternMatch(ptn_aggregateMIN_Table_Field, sqlParts))
            {
                Type = AGGREGATETypes.MIN;
                matchType = ptn_aggregateMIN_Table_Field;
                isTableField = true;
            }
            if (Utilities.DoesSQLPatternMatch(ptn_aggregateMAX_Table_Field, sqlParts))
            {
                Type = AGGREGATETypes.MAX;
                matchType = ptn_aggregateMAX_Table_Field;
                isTableField = true;
            }

            if (isTableField)
            {

                int i = 0;
                per.AteSomething = true;


                // Positions 2 and 4 hold the table and field words in every pattern, so the
                // argument is built the same way whichever aggregate matched. Example: SUM (
                // orders . qty ) gives TableName orders and FieldName qty.
                TABLEFIELDSPECIFIER field = new TABLEFIELDSPECIFIER();
                field.TableName = sqlParts[2].AtePortion;
                field.FieldName = sqlParts[4].AtePortion;
                this.Argument = field;

                i = 0;
                // The first matchType.Length tokens are eaten and the rest go to Remaining. With
                // SUM ( t . f ) x, the six call tokens are eaten and Remaining holds only x.
                // OriginalBeforEat gets a copy of the whole input.
                for (; i < matchType.Length; i++)
                {
                    per.AtePortion.Add(sqlParts[i]);
                }
                i = matchType.Length;
                for (; i < sqlParts.Count; i++)
                {
                    per.Remaining.Add(sqlParts[i]);
                }

                i = 0;
                for (; i < sqlParts.Count; i++)
                {
                    per.OriginalBeforEat.Add(sqlParts[i]);
                }
                this.AtePortion = per.AtePortion;
                // Parts keeps the eaten tokens so that ToString can read the function token at
                // Parts[0].
                this.Parts = per.AtePortion.Cast<object>().ToList();
            }

            return per;
        }

        /// <summary>
        /// Starting at itsp, takes an aggregate token, an open bracket, one operand and a close
        /// bracket, with any whitespace between them; leftNeighbour is not read. Returns the four
        /// parts on success and an empty list otherwise, and stores that same list in Parts.
        /// </summary>
        public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
        {
            List<object> lstParts = new List<object>();
            if (tokensOrPatterns[itsp] is IAggregateFunc)
            {
                lstParts.Add(tokensOrPatterns[itsp]);
                this.ConsumedParts.Add(tokensOrPatterns[itsp]);
                // Every token walked, whitespace included, is appended to ConsumedParts. lstParts
                // collects only brackets and operands, and any other non-whitespace token empties
                // it and ends the walk.
                for (int i = itsp+1; i < tokensOrPatterns.Count; i++)
                {
                    this.ConsumedParts.Add(tokensOrPatterns[i]);
                    if (tokensOrPatterns[i].GetType() == typeof(OpenRoundBracket) ||
                        tokensOrPatterns[i] is IOperand ||
                        tokensOrPatterns[i].GetType() == typeof(CloseRoundBracket))
                    {
                        lstParts.Add(tokensOrPatterns[i]);
                    }
                    else
                    {
                        if (tokensOrPatterns[i].GetType() == typeof(WhiteSpaceSequence)) continue;                        
                        lstParts.Clear();
                        break;
                    }
                    // The walk stops as soon as four significant parts are held. Example: SUM,
                    // space, (, t.f, ) gives four parts, while ConsumedParts holds all five
                    // tokens.
                    if (lstParts.Count == 4)
                    {
                        break;
                    }
                }
                if (lstParts.Count < 4)
                {
                    lstParts.Clear();
                }
                else
                {
                    // Collecting stops on count alone, so the order is checked here. SUM ( a b
                    // yields four parts but fails because the fourth is not a close bracket.
                    if ((!(lstParts[0] is IAggregateFunc)) ||
                        (lstParts[1].GetType() != typeof(OpenRoundBracket)) ||
                        (!(lstParts[2] is IOperand)) ||
                        (lstParts[3].GetType() != typeof(CloseRoundBracket)))
                    {
                        lstParts.Clear();
                    }
                    else
                    {
                        this.Argument = (ISQLPatternEater)lstParts[2];
                    }
                }
            }
            this.Parts = lstParts;
            return lstParts;
        }
        public override string ToString()
        {
            return this.ToString(null);
        }
        /// <summary>
        /// Parts[0] supplies the function name, so this needs TryEat or TryEatMixed to have
        /// succeeded first.
        /// </summary>
        public string ToString(Utilities.Renamer renamer)
        {
            string sql = "";
            sql = Parts[0].ToString() + "(";
            Type myType = this.Argument.GetType();

            // Searches the argument's public methods for a ToString overload taking a Renamer,
            // matching on each method's printed signature. If one is found it is invoked by
            // reflection with the renamer; otherwise the plain ToString is used. A
            // TABLEFIELDSPECIFIER argument has that overload.
            MemberInfo[] custmembers = myType.GetMethods();
            bool shouldrename = false;
            foreach (MemberInfo m in custmembers)
            {
                if (m.ToString() == "System.String ToString(Renamer)")
                {
                    shouldrename = true;
                    break;
                }

            }
            if (!shouldrename)
            {
                sql += this.Argument.ToString();
            }
            else
            {
                object argsql = myType.InvokeMember("ToString", BindingFlags.InvokeMethod, null, this.Argument,
                                                    new object[] { renamer });
                sql += (string)argsql;
            }

            sql += ")";
            return sql;
        }

        public List<SQL_Patterns.DatabasePatterns.TABLEFIELDSPECIFIER> FieldsInvolved {
            // Fields come only from the argument; a TABLEFIELDSPECIFIER argument yields a one-item
            // list holding itself. The setter always throws.
            get { return this.Argument.FieldsInvolved; } 
            set { throw new NotSupportedException(); } }
    }
}

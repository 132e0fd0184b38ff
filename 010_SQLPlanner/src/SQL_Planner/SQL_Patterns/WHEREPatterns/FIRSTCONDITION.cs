/*
 * Recognises one comparison at the start of a token list: table.field against table.field, or
 * table.field against a quoted string or a number on either side. TryEat records which shape
 * matched in ArgType and eats exactly that many tokens. The mixed-list entry point and
 * FieldsInvolved throw.
 */
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Token_Types;
using SQL_Planner.SQL_Token_Types.Literals;
using SQL_Planner.SQL_Token_Types.Unknown;
using System;
using System.Collections.Generic;

namespace SQL_Planner.SQL_Patterns.WHEREPatterns
{
    class FIRSTCONDITION : ISQLPatternEater
    {
        public ArgTypes ArgType { get; set; }

        public List<ISQLEater> AtePortion { get; set; }

        public PatternEatResult TryEat(List<ISQLEater> sqlParts)
        {
            PatternEatResult per = new PatternEatResult();            
            per.AteSomething = false;
            per.AtePortion = new List<ISQLEater>();
            per.OriginalBeforEat = new List<ISQLEater>();
            per.PatternEater = this;
            per.Remaining = new List<ISQLEater>();


            Type[] matchType = null;
            // field_field is seven tokens and the four literal shapes are five each. A field is
            // always word, period, word, and a Comparator sits between the two sides.
            Type[] ptn_field_field =
                                    {
                                        typeof(UNKOWNWord),
                                        typeof(Period),
                                        typeof(UNKOWNWord),
                                        typeof(Comparator),
                                        typeof(UNKOWNWord),
                                        typeof(Period),
                                        typeof(UNKOWNWord)
                                    };
            Type[] ptn_stringliteral_field =
                                    {
                                        typeof(SingleQuoteStringLiteral),
                                        typeof(Comparator),
                                        typeof(UNKOWNWord),
                                        typeof(Period),
                                        typeof(UNKOWNWord)
                                    };
            Type[] ptn_field_stringliteral =
                                    {
                                        typeof(UNKOWNWord),
                                        typeof(Period),
                                        typeof(UNKOWNWord),
                                        typeof(Comparator),                                        
                                        typeof(SingleQuoteStringLiteral)
                                    };
            Type[] ptn_numberliteral_field =
                                    {
                                        typeof(NumberLiteral),
                                        typeof(Comparator),
                                        typeof(UNKOWNWord),
                                        typeof(Period),
                                        typeof(UNKOWNWord)
                                    };
            Type[] ptn_field_numberliteral =
                                      {
                                        typeof(UNKOWNWord),
                                        typeof(Period),
                                        typeof(UNKOWNWord),
                                        typeof(Comparator),
                                        typeof(NumberLiteral)
                                    };

            // The combined test only decides whether anything is eaten. Each pattern is then
            // tested again, so ArgType and matchType come from the last one that matches.
            if (Utilities.DoesSQLPatternMatch(ptn_field_field, sqlParts) ||
                Utilities.DoesSQLPatternMatch(ptn_stringliteral_field, sqlParts) ||
                Utilities.DoesSQLPatternMatch(ptn_field_stringliteral, sqlParts) ||
                Utilities.DoesSQLPatternMatch(ptn_numberliteral_field, sqlParts) ||
                Utilities.DoesSQLPatternMatch(ptn_field_numberliteral, sqlParts))
            {

                // Example: orders . qty > 5 matches field_numberliteral, so ArgType is
                // field_numberliteral and five tokens are eaten. 'x' = t . f matches
                // stringliteral_field.
                if (Utilities.DoesSQLPatternMatch(ptn_field_field, sqlParts))
                {
                    this.ArgType = ArgTypes.field_field;
                    matchType = ptn_field_field;
                }
                if (Utilities.DoesSQLPatternMatch(ptn_stringliteral_field, sqlParts))
                {
                    this.ArgType = ArgTypes.stringliteral_field;
                    matchType = ptn_stringliteral_field;
                }
                if (Utilities.DoesSQLPatternMatch(ptn_field_stringliteral, sqlParts))
                {
                    this.ArgType = ArgTypes.field_stringliteral;
                    matchType = ptn_field_stringliteral;
                }
                if (Utilities.DoesSQLPatternMatch(ptn_numberliteral_field, sqlParts))
                {
                    this.ArgType = ArgTypes.numberliteral_field;
                    matchType = ptn_numberliteral_field;
                }
                if (Utilities.DoesSQLPatternMatch(ptn_field_numberliteral, sqlParts))
                {
                    this.ArgType = ArgTypes.field_numberliteral;
                    matchType = ptn_field_numberliteral;
                }
                int i = 0;
                per.AteSomething = true;
               

                i = 0;
                // The first matchType.Length tokens are eaten and the rest go to Remaining;
                // OriginalBeforEat copies the whole input. Only ArgType and AtePortion keep the
                // match, so the operands stay in AtePortion at the positions their pattern fixes.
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


            }

            return per;
        }

        public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
        {
            throw new NotSupportedException();
        }

        public List<SQL_Patterns.DatabasePatterns.TABLEFIELDSPECIFIER> FieldsInvolved {get {
                throw new NotSupportedException();
            } set { throw new NotSupportedException(); }}

        /// <summary>
        /// The numeric values follow their own order, not the order of the checks in TryEat. For
        /// example, stringliteral_field is 2 although it is tested second.
        /// </summary>
        public enum ArgTypes { field_field = 0, field_stringliteral = 1, stringliteral_field = 2, field_numberliteral = 3, numberliteral_field = 4}
    }
}

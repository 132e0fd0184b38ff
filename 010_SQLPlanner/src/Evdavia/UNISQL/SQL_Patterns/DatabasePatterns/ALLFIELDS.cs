/*
 * Represents the "*" all-columns marker of a SELECT list. TryEat matches a single STAR token at
 * the head of an eater list and splits the list into the eaten part and the remainder. TryEatMixed
 * claims a whitespace-then-STAR pair only after SELECT, TOP_N, DISTINCT or a comma. ToString
 * prints "*" unless a renamer is given, and FieldsInvolved is always empty.
 */
using System;
using System.Collections.Generic;
using SQL_Planner;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using Renamer = SQL_Planner.Utilities.Renamer;

namespace Evdavia.UNISQL.SQL_Patterns.DatabasePatterns
{
    public class ALLFIELDS : ISQLPatternEater
    {
        public ALLFIELDS()
        {
            ConsumedParts = new List<object>();
        }
        public List<object> ConsumedParts { get; set; }

        public List<object> Parts { get; set; }

        public List<ISQLEater> AtePortion { get; set; }

        public PatternEatResult TryEat(List<ISQLEater> sqlParts)
        {
            // The result starts as "no match" with empty lists, so callers get non-null lists even
            // when nothing is eaten.
            PatternEatResult per = new PatternEatResult();
            per.AteSomething = false;
            per.AtePortion = new List<ISQLEater>();
            per.OriginalBeforEat = new List<ISQLEater>();
            per.PatternEater = this;
            per.Remaining = new List<ISQLEater>();
            Type[] pattern = new Type[] {
                typeof(SQL_Token_Types.Database.STAR)
            };
            // The pattern has one element. For [STAR, FROM, t] the eaten part is [STAR], Remaining
            // is [FROM, t], and OriginalBeforEat holds all three items.
            if (Utilities.DoesSQLPatternMatch(pattern, sqlParts))
            {
                int i = 0;
                per.AteSomething = true;
                for (i = 0; i < pattern.Length; i++)
                {
                    per.AtePortion.Add(sqlParts[i]);
                }
                for (i = pattern.Length; i < sqlParts.Count; i++)
                {
                    per.Remaining.Add(sqlParts[i]);
                }
                for (i = 0; i < sqlParts.Count; i++)
                {
                    per.OriginalBeforEat.Add(sqlParts[i]);
                }
                // The instance's AtePortion is updated only on a match.
                this.AtePortion = per.AtePortion;
            }
            return per;
        }

        public override string ToString()
        {
            return this.ToString(null);
        }

        public string ToString(Renamer renamer)
        {
            if (renamer != null)
            {
                // The renamer receives this object, and its result replaces "*" entirely.
                return renamer(this);
            }
            return "*";
        }

        public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
        {
            List<object> AtePortion = new List<object>();

            // At least two items from itsp are needed so that the itsp + 1 lookup below stays in
            // range.
            if (tokensOrPatterns.Count - itsp >= 2 && leftNeighbour != null)
            {
                // Limiting the left neighbour keeps a star inside an expression such as a * b from
                // being claimed here.
                if (leftNeighbour.GetType() == typeof(SQL_Planner.SELECT) || //Indicates we are selct * from...
                    leftNeighbour.GetType() == typeof(SQL_Patterns.SELECTPatterns.TOP_N) ||
                    leftNeighbour.GetType() == typeof(SQL_Patterns.SELECTPatterns.DISTINCT) ||
                    leftNeighbour is Comma)
                {
                    //Indicates there is a star next
                    if (tokensOrPatterns[itsp].GetType() == typeof(WhiteSpaceSequence) &&
                        tokensOrPatterns[itsp + 1].GetType() == typeof(SQL_Token_Types.Database.STAR))
                    {
                        // Both the whitespace and the star count as consumed, but only the star is
                        // returned. Input with no whitespace before the star does not match here.
                        ConsumedParts.Add(tokensOrPatterns[itsp]);
                        ConsumedParts.Add(tokensOrPatterns[itsp + 1]);
                        AtePortion.Add(tokensOrPatterns[itsp + 1]);
                    }
                }
            }
            return AtePortion;
        }


        public List<TABLEFIELDSPECIFIER> FieldsInvolved
        {
            get
            {
                List<TABLEFIELDSPECIFIER> l = new List<TABLEFIELDSPECIFIER>();
                return l;//this is a star so no first hand involvement of any field of a table
            }
            set { throw new NotSupportedException(); }
        }
    }
}

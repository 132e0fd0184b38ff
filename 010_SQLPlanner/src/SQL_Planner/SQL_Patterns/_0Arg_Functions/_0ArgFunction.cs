using System;
using System.Collections.Generic;
using System.Linq;
using Evdavia.UNISQL.SQL_Token_Types.NonSQLFunctions;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns.DatabasePatterns;

namespace SQL_Planner.SQL_Patterns._0Arg_Functions
{
    /// <summary>
    /// Pattern for calls with no arguments, Function(). NOW is the exception and may also appear
    /// without brackets.
    /// </summary>
    public class _0ArgFunction : ISQLPatternEater, IFunction, IOperand
    {
        public _0ArgFunction()
        {
            ConsumedParts = new List<object>();
        }
        public List<object> ConsumedParts { get; set; }
        //Parts e.g. [PatterForA, PatternForTheFunction, PatternForB] - filled and assigned ONLY by TryEatMixed
        public List<object> Parts { get; set; }
        public IFunction0Arg Function { get; set; }
        public List<ISQLEater> AtePortion
        {
            get;
            set;
        }


        public PatternEatResult TryEat(List<ISQLEater> sqlParts)
        {
            throw new NotSupportedException();
        }



        public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
        {
            List<object> pp = new List<object>();
            if (tokensOrPatterns[itsp] is IFunction0Arg)
            {
                pp.Add(tokensOrPatterns[itsp]);
                ConsumedParts.Add(tokensOrPatterns[itsp]);
                for (int i = itsp + 1; i < tokensOrPatterns.Count; i++) //loop through the rest of the glued parts / bits from the position of the Function call
                {
                    ConsumedParts.Add(tokensOrPatterns[i]);
                    if (tokensOrPatterns[i].GetType() == typeof(OpenRoundBracket) || tokensOrPatterns[i].GetType() == typeof(CloseRoundBracket))
                    {
                        pp.Add(tokensOrPatterns[i]);
                    }
                    else if (tokensOrPatterns[i].GetType() == typeof(WhiteSpaceSequence))
                    {
                        continue; //disregard whitespacing
                    }
                    else
                    {
                        if (tokensOrPatterns[itsp] is NOW)
                        {
                            // When NOW is followed by something other than a bracket, it stays
                            // matched on its own and consumes nothing after it. After a bracket,
                            // any other token rejects the match.
                            if (pp.Count == 1) //NOW followed by something other than a bracket: keep NOW on its own
                            {
                                ConsumedParts.RemoveRange(1, ConsumedParts.Count - 1);
                                break;
                            }
                            else
                            {
                                pp.Clear();
                                break;
                            }
                        }
                        else
                        {
                            pp.Clear();
                            break;
                        }
                    }

                    //close the function if we have all of Function + "(" + ")" = 3 parts in that order
                    if (pp.Count == 3)
                    {
                        break;
                    }
                }

                //if we have the pattern for the ordered eats - set it as a field
                bool patternMatches = true;
                //NOW
                if (pp.Count < 3)
                {
                    // Only a lone NOW survives with fewer than three parts. Any other incomplete
                    // match is cleared.
                    if (!(pp.Count > 0 && pp[0] is NOW)) { pp.Clear(); patternMatches = false; } //Special case: a lone NOW is kept, anything else incomplete is cleared.
                }
                //GETDATE()
                if (patternMatches && pp.Count == 3)
                {
                    if (!(pp[0] is IFunction0Arg && pp[1].GetType() == typeof(OpenRoundBracket) && pp[2].GetType() == typeof(CloseRoundBracket)))
                    {
                        pp.Clear(); patternMatches = false;
                    }
                }

                if (patternMatches)
                {
                    Function = ((IFunction0Arg)pp[0]);
                }

            }
            Parts = pp;
            return pp;
        }

        //Get all fields involved with tables and aliases 
        public List<TABLEFIELDSPECIFIER> FieldsInvolved
        {
            get
            {
                return new List<TABLEFIELDSPECIFIER>();
            }
            set { throw new NotSupportedException(); }
        }

        //reassemble the parts
        public override string ToString()
        {
            return ToString(null);
        }

        /// <summary>
        /// Always writes empty brackets, so a bare NOW is written back out as NOW().
        /// </summary>
        public string ToString(Utilities.Renamer renamer)
        {
            string a = "";
            a += Function.ToString();
            a += "(";
            a += ")";
            return a;
        }
        public string Alias { get; set; }
    }
}

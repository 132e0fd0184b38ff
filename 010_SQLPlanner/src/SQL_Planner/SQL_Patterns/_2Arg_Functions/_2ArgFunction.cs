/*
 * Matches two-argument calls of the form function ( operand , operand ) in a mixed list of tokens
 * and patterns, skipping whitespace. On success it records the function and both operands, and an
 * empty returned list means no match. ToString writes the call back as SQL text, using an
 * argument's Renamer overload when reflection finds one. It also rewrites some functions: CONCAT
 * becomes a + join, LEFT and RIGHT get a start position, and INSTR becomes CHARINDEX with its
 * arguments swapped.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Evdavia.UNISQL.SQL_Token_Types.Functions;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns.DatabasePatterns;

namespace SQL_Planner.SQL_Patterns._2Arg_Functions
{
    public class _2ArgFunction : ISQLPatternEater, IFunction, IOperand
    {
        public _2ArgFunction()
        {
            ConsumedParts = new List<object>();
        }
        /// <summary>
        /// Accumulates every visited token, whitespace and the token that ended a failed match
        /// included, and is never cleared.
        /// </summary>
        public List<object> ConsumedParts { set; get; }
        //Parts e.g. [PatterForA, PatternForTheFunction, PatternForB] - filled and assigned ONLY by TryEatMixed
        public List<object> Parts { get; set; }
        public IFunction2Arg Function { get; set; }
        public object Argument1 { get; set; }
        public object Argument2 { get; set; }

        public List<ISQLEater> AtePortion
        {
            get;
            set;
        }

        public PatternEatResult TryEat(List<ISQLEater> sqlParts)
        {
            throw new NotSupportedException();
        }



        /// <summary>
        /// Returns the six matched pieces, also stored in Parts, or an empty list; Function and
        /// both arguments change only on a match.
        /// </summary>
        public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
        {
            List<object> pp = new List<object>();
            if (tokensOrPatterns[itsp] is IFunction2Arg)
            {
                pp.Add(tokensOrPatterns[itsp]);
                ConsumedParts.Add(tokensOrPatterns[itsp]);
                for (int i = itsp + 1; i < tokensOrPatterns.Count; i++) //loop through the rest of the glued parts / bits from the position of the Function call
                {
                    ConsumedParts.Add(tokensOrPatterns[i]);
                    // Commas are compared by exact type, while operands may be any IOperand,
                    // including nested patterns.
                    if (tokensOrPatterns[i].GetType() == typeof(OpenRoundBracket) || tokensOrPatterns[i] is IOperand || tokensOrPatterns[i].GetType() == typeof(Comma) || tokensOrPatterns[i].GetType() == typeof(CloseRoundBracket))
                    {
                        pp.Add(tokensOrPatterns[i]);
                    }
                    else if (tokensOrPatterns[i].GetType() == typeof(WhiteSpaceSequence))
                    {
                        continue; //disregard whitespacing
                    }
                    else
                    {
                        pp.Clear();
                        break;
                    }
                    //close the function if we have all of Function + "(" + argument + "," + argument + ")" = 6 parts in that order
                    if (pp.Count == 6)
                    {
                        // Six pieces make a full call; later tokens are not visited.
                        break;
                    }
                }

                //if we have the pattern for the ordered eats - set it as a field
                if (pp.Count < 6)
                {
                    // Example: F ( a ) has only four pieces, so it is dropped.
                    pp.Clear();
                }
                else if (!(pp[0] is IFunction2Arg && pp[1].GetType() == typeof(OpenRoundBracket) && pp[2] is IOperand && pp[3].GetType() == typeof(Comma) && pp[4] is IOperand && pp[5].GetType() == typeof(CloseRoundBracket)))
                {
                    // The right kinds in the wrong order fail here, e.g. F ( a a , ), where piece
                    // 3 is not a comma.
                    pp.Clear();
                }
                else
                {
                    if (pp[0] is IFunction2Arg && pp[1].GetType() == typeof(OpenRoundBracket) && pp[2] is IOperand && pp[3].GetType() == typeof(Comma) && pp[4] is IOperand && pp[5].GetType() == typeof(CloseRoundBracket))
                    {
                        Function = ((IFunction2Arg)pp[0]);
                        Argument1 = pp[2]; //whatever the function applies to (can also be a nested function)
                        Argument2 = pp[4]; //whatever the function applies to (can also be a nested function)
                    }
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
                List<TABLEFIELDSPECIFIER> fi = new List<TABLEFIELDSPECIFIER>();
                // Fields come only from pattern arguments, the first argument's before the
                // second's; duplicates are kept.
                if (Argument1 is ISQLPatternEater)
                {
                    fi.AddRange(((ISQLPatternEater)Argument1).FieldsInvolved);
                }
                if (Argument2 is ISQLPatternEater)
                {
                    fi.AddRange(((ISQLPatternEater)Argument2).FieldsInvolved);
                }
                return fi;
            }
            set { throw new NotSupportedException(); }
        }

        //reassemble the parts
        public override string ToString()
        {
            return ToString(null);
        }

        /// <summary>
        /// Needs a successful match, because both arguments are read with GetType, which fails on
        /// null.
        /// </summary>
        public string ToString(Utilities.Renamer renamer)
        {
            string a = "";
            string ToString1 = "";
            string ToString2 = "";
            // CONCAT drops its name, so a CONCAT of a and b renders as (a+b).
            if (Function.GetType() != typeof(CONCAT)) {
              a += Function.ToString();
            }
            a += "(";

            Type t1 = Argument1.GetType();
            Type t2 = Argument2.GetType();
            // Each argument's public methods are scanned for one whose signature text is String
            // ToString(Renamer). When one is found it is invoked with the renamer; otherwise plain
            // ToString is used.
            System.Reflection.MemberInfo[] members1 = t1.GetMethods();
            System.Reflection.MemberInfo[] members2 = t2.GetMethods();
            bool hasToStringImpl1 = false;
            bool hasToStringImpl2 = false;
            if (members1 != null)
            {
                foreach (var info in members1)
                {
                    if (info.ToString() == "System.String ToString(Renamer)")
                    {
                        hasToStringImpl1 = true;
                        break;
                    }
                }
            }
            if (members2 != null)
            {
                foreach (var info in members2)
                {
                    if (info.ToString() == "System.String ToString(Renamer)")
                    {
                        hasToStringImpl2 = true;
                        break;
                    }
                }
            }
            if (!hasToStringImpl1)
            {
                a += Argument1.ToString();
                ToString1 = Argument1.ToString();
            }
            else
            {
                var k1 = t1.InvokeMember("ToString", System.Reflection.BindingFlags.InvokeMethod, null, Argument1, new object[] { renamer });
                a += (string)k1;
                ToString1 = (string)k1;
            }
            if (Function.GetType() == typeof(CONCAT))
            {
                a += '+';
            }
            else
            {
                a += ",";
            }
            // LEFT gets a start of 1 inserted, so LEFT(s,n) renders as the function text followed
            // by (s,1,n).
            if (Function is LEFTFn)
            {
                a += "1,";
            }
            // The second argument's text is computed before it is appended, because RIGHT needs it
            // inside its length expression.
            if (!hasToStringImpl2)
            {
                ToString2 = Argument2.ToString();
            }
            else {
                ToString2 = (string)t2.InvokeMember("ToString", System.Reflection.BindingFlags.InvokeMethod, null, Argument2, new object[] { renamer });
            }
            if (Function is RIGHTFn)
            {
                // RIGHT(s,n) becomes the function text followed by (s,LEN(s) - (n) + 1,n), a start
                // position counted back from the end.
                a += string.Format("LEN({0}) - ({1}) + 1", ToString1, ToString2) + ",";
            }
            a += ToString2;
            a += ")";
            if (Function is INSTR) {
                // INSTR discards everything built so far and becomes CHARINDEX with the arguments
                // swapped: INSTR(a,b) gives CHARINDEX(b, a).
                a = string.Format("CHARINDEX({0}, {1})", ToString2, ToString1);
            }
            return a;
        }
        public string Alias { get; set; }
    }
}

/*
 * Parses a call to a three-argument function token (IFunction3Arg) of the exact shape FUNC ( arg ,
 * arg , arg ) from a mixed list of tokens and patterns, and keeps the function and its three
 * arguments. TryEatMixed collects up to eight non-whitespace items and then checks each position.
 * For IIF, the first argument may be a condition instead of an operand. FieldsInvolved merges the
 * fields of any argument that is a pattern eater. ToString(Renamer) prints FUNC(a,b,c), except for
 * IIF, which is written as a CASE WHEN expression.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using Evdavia.UNISQL.SQL_Token_Types.NonSQLFunctions;
using SQL_Planner;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using Renamer = SQL_Planner.Utilities.Renamer;

namespace Evdavia.UNISQL.SQL_Patterns._3ArgFunctions
{
    class _3ArgFunction : ISQLPatternEater, IFunction, IOperand
    {
        public _3ArgFunction()
        {
            ConsumedParts = new List<object>();
        }
        public List<object> ConsumedParts { get; set; }

        public List<object> Parts { get; set; }

        /// <summary>
        /// Function type is IFunction3Arg not IFunction
        /// </summary>
        public IFunction3Arg Function { get; set; }

        /// <summary>
        /// Whatever function arg1 is
        /// </summary>
        public object Argument1 { get; set; }
        /// <summary>
        /// Whatever function arg2 is
        /// </summary>
        public object Argument2 { get; set; }
        /// <summary>
        /// Whatever function arg3 is
        /// </summary>
        public object Argument3 { get; set; }

        public List<ISQLEater> AtePortion { get; set; }



        public PatternEatResult TryEat(List<ISQLEater> sqlParts)
        {
            throw new NotSupportedException();
        }

        public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
        {
            List<object> AtePortion = new List<object>();
            // Nothing is eaten unless the item at itsp is a three-argument function token.
            if (tokensOrPatterns[itsp] is IFunction3Arg)
            {
                AtePortion.Add(tokensOrPatterns[itsp]);
                ConsumedParts.Add(tokensOrPatterns[itsp]);
                for (int i = itsp + 1; i < tokensOrPatterns.Count; i++)
                {
                    ConsumedParts.Add(tokensOrPatterns[i]);
                    // Each argument must be a single item, so a compound argument has to be built
                    // into a pattern, such as a MathExpression, before this eater runs. Conditions
                    // are accepted only when the function is IIF.
                    if (tokensOrPatterns[i].GetType() == typeof(OpenRoundBracket) ||
                        tokensOrPatterns[i] is IOperand ||
                        (tokensOrPatterns[itsp] is Evdavia.UNISQL.SQL_Token_Types.NonSQLFunctions.IIF &&
                        (tokensOrPatterns[i] is CONDITIONCONTAINER || tokensOrPatterns[i] is CONDITION))

                        || tokensOrPatterns[i].GetType() == typeof(Comma) ||
                        tokensOrPatterns[i].GetType() == typeof(CloseRoundBracket)
                        )
                    {
                        AtePortion.Add(tokensOrPatterns[i]);
                    }
                    else if (tokensOrPatterns[i].GetType() == typeof(WhiteSpaceSequence))
                    {
                        // Whitespace is recorded in ConsumedParts but does not count toward the
                        // eight items.
                        continue;
                    }
                    else
                    {
                        AtePortion.Clear(); break;
                    }
                    if (AtePortion.Count == 8) break; // The fucntion has 8 tokens only, no need to iterate counter
                }
                // Example: IIF(c, 'a', 'b') yields [IIF, (, c, ',', 'a', ',', 'b', )]. The
                // arguments sit at indices 2, 4 and 6, with punctuation at 1, 3, 5 and 7. A
                // shorter run, or one where any position has the wrong kind, is cleared.
                if (AtePortion.Count < 8) { AtePortion.Clear(); }
                else if (!(AtePortion[0] is IFunction3Arg &&
                          AtePortion[1].GetType() == typeof(OpenRoundBracket) &&
                         (AtePortion[2] is IOperand ||
                         (AtePortion[0] is Evdavia.UNISQL.SQL_Token_Types.NonSQLFunctions.IIF &&
                         (AtePortion[2] is CONDITIONCONTAINER || AtePortion[2] is CONDITION))) &&
                          AtePortion[3].GetType() == typeof(Comma) &&
                          AtePortion[4] is IOperand &&
                          AtePortion[5].GetType() == typeof(Comma) &&
                          AtePortion[6] is IOperand &&
                          AtePortion[7].GetType() == typeof(CloseRoundBracket)
                         ))
                { AtePortion.Clear(); }
                else
                {
                    // Function and arguments are assigned only on a full match; a failed attempt
                    // leaves their earlier values as they were.
                    Function = (IFunction3Arg)AtePortion[0];
                    Argument1 = AtePortion[2];
                    Argument2 = AtePortion[4];
                    Argument3 = AtePortion[6];
                }
            }
            Parts = AtePortion;
            return AtePortion;
        }

        public List<TABLEFIELDSPECIFIER> FieldsInvolved
        {
            get
            {
                List<TABLEFIELDSPECIFIER> L = new List<TABLEFIELDSPECIFIER>();
                // Each argument is checked separately; plain literals add no fields.
                if (Argument1 is ISQLPatternEater)
                {
                    L.AddRange(((ISQLPatternEater)Argument1).FieldsInvolved);
                }
                if (Argument2 is ISQLPatternEater)
                {
                    L.AddRange(((ISQLPatternEater)Argument2).FieldsInvolved);
                }
                if (Argument3 is ISQLPatternEater)
                {
                    L.AddRange(((ISQLPatternEater)Argument3).FieldsInvolved);
                }
                return L;
            }
            set { throw new NotSupportedException(); }
        }
        public override string ToString()
        {
            // Renders without renaming by passing a null renamer.
            return ToString(null);
        }

        public string ToString(Renamer renamer)
        {
            string t = "";
            string A1 = "";
            string A2 = "";
            string A3 = "";
            t += Function.ToString();
            t += "(";


            // GetType is called on all three arguments, so they must be set, which happens only
            // after a successful TryEatMixed.
            Type T1 = Argument1.GetType();
            Type T2 = Argument2.GetType();
            Type T3 = Argument3.GetType();

            bool T1_isAnIQuery = false;
            bool T2_isAnIQuery = false;
            bool T3_isAnIQuery = false;
            // Like MathExpression, an argument type that has a public ToString(Renamer) method is
            // rendered through it by reflection, so the renamer reaches nested patterns. Other
            // arguments use plain ToString.
            MemberInfo[] T1_members = T1.GetMethods();
            MemberInfo[] T2_members = T2.GetMethods();
            MemberInfo[] T3_members = T3.GetMethods();
            if (T1_members != null)
            {
                foreach (MemberInfo mi in T1_members)
                {
                    if (mi.ToString() == "System.String ToString(Renamer)")
                    {
                        T1_isAnIQuery = true; break;
                    }
                }
            }
            if (T2_members != null)
            {
                foreach (MemberInfo mi in T2_members)
                {
                    if (mi.ToString() == "System.String ToString(Renamer)")
                    {
                        T2_isAnIQuery = true; break;
                    }
                }
            }
            if (T3_members != null)
            {
                foreach (MemberInfo mi in T3_members)
                {
                    if (mi.ToString() == "System.String ToString(Renamer)")
                    {
                        T3_isAnIQuery = true; break;
                    }
                }
            }
            if (!T1_isAnIQuery)
            {
                t += Argument1.ToString();
                A1 = Argument1.ToString();
            }
            else
            {
                object r = T1.InvokeMember("ToString",
                  BindingFlags.InvokeMethod,
                 null, Argument1, new object[] { renamer });
                t += (string)r;
                A1 = (string)r;
            }
            // Arguments are joined with bare commas, giving output such as "FUNC(a,b,c)".
            t += ",";
            if (!T2_isAnIQuery)
            {
                t += Argument2.ToString();
                A2 = Argument2.ToString();
            }
            else
            {
                object r = T2.InvokeMember("ToString",
                  BindingFlags.InvokeMethod,
                 null, Argument2, new object[] { renamer });
                t += (string)r;
                A2 = (string)r;
            }
            t += ",";
            if (!T3_isAnIQuery)
            {
                t += Argument3.ToString();
                A3 = Argument3.ToString();
            }
            else
            {
                object r = T3.InvokeMember("ToString",
                  BindingFlags.InvokeMethod,
                 null, Argument3, new object[] { renamer });
                t += (string)r;
                A3 = (string)r;
            }
            t += ")";
            // For IIF the text built in t is replaced using the saved argument strings. IIF(c, 1,
            // 0) becomes "CASE WHEN (c) THEN 1 ELSE 0 END ", with a trailing space.
            if (Function is Evdavia.UNISQL.SQL_Token_Types.NonSQLFunctions.IIF)
            {
                t = "CASE WHEN (" + A1 + ") THEN " + A2 + " ELSE " + A3 + " END ";
            }
            return t;
        }

        public string Alias { get; set; }
    }
}

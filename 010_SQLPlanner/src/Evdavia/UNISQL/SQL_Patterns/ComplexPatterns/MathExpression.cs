/*
 * Recognises an arithmetic expression in a mixed list of tokens and patterns: operands alternating
 * with operators, optionally wrapped in one pair of round brackets. TryEatMixed scans forward from
 * itsp, and last_added decides whether an operand or an operator may come next. The scan stops at
 * a comma, comparator, keyword or closing bracket. Afterwards the run is rejected unless it holds
 * an operator, ends in an operand and met no inner opening bracket. IsContained is both read and
 * written: the scan sets it when it takes a leading '(', and a ')' is consumed only when it is
 * set. FieldsInvolved and ToString(Renamer) walk Parts, which the last TryEatMixed call sets.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using SQL_Planner;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using SQL_Planner.SQL_Token_Types;
using Renamer = SQL_Planner.Utilities.Renamer;

namespace Evdavia.UNISQL.SQL_Patterns.ComplexPatterns
{
    public class MathExpression : ISQLPatternEater, IOperand, IArgument
    {
        public MathExpression()
        {
            ConsumedParts = new List<object>();
        }
        /// <summary>
        /// Implies to SQL Planner that brackets are surrounding it
        /// </summary>
        public bool IsContained { get; set; }
        /// <summary>
        /// The full span walked, including whitespace and brackets that the returned list leaves
        /// out. It is cleared together with that list whenever the run is rejected.
        /// </summary>
        public List<object> ConsumedParts { get; set; }

        public List<object> Parts { get; set; }

        public List<ISQLEater> AtePortion { get; set; }

        public PatternEatResult TryEat(List<ISQLEater> sqlParts)
        {
            throw new NotSupportedException();
        }

        public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
        {
            List<object> AtePortion = new List<object>();
            // Becomes false on two operands in a row, on an operator that is not allowed at its
            // position, or on an item of an unexpected kind.
            bool Valid = true;

            bool IsOperatorPresent = false;
            bool IsClosingBracketPresent = false;
            // The last operand or operator accepted; null means nothing has been accepted yet.
            object last_added = null;
            int i = itsp;

            while (true)
            {
                if (tokensOrPatterns[i] is IOperand)
                {
                    // An operand is accepted at the start or right after an operator. A second
                    // operand in a row, as in "a b", makes the run invalid.
                    if (last_added == null)
                    {
                        AtePortion.Add(tokensOrPatterns[i]);
                        ConsumedParts.Add(tokensOrPatterns[i]);
                        last_added = tokensOrPatterns[i];
                    }
                    else if (last_added.GetType() == typeof(Operator))
                    {
                        AtePortion.Add(tokensOrPatterns[i]);
                        ConsumedParts.Add(tokensOrPatterns[i]);
                        last_added = tokensOrPatterns[i];
                    }
                    else
                    {
                        Valid = false;
                        break;
                    }
                }
                else if (tokensOrPatterns[i].GetType() == typeof(Operator) ||
                    tokensOrPatterns[i].GetType() == typeof(SQL_Token_Types.Database.STAR))
                {
                    // A '-' is allowed even with no operand before it, as a leading minus in "-5",
                    // unless the raw item before it (or before the whitespace in front of it) is
                    // ')'. Every other operator, and a STAR, needs an operand before it.
                    bool IsValid2 = false;
                    if (tokensOrPatterns[i] is SQL_Planner.Operator)
                    {
                        if ((tokensOrPatterns[i] as Operator).ToString() == "-")
                        {
                            IsValid2 = true;
                            if (i > 0)
                            {
                                if (tokensOrPatterns[i - 1] is CloseRoundBracket)
                                {
                                    IsValid2 = false;
                                }
                                else if (tokensOrPatterns[i - 1] is WhiteSpaceSequence)
                                {
                                    if (i > 1 && tokensOrPatterns[i - 2] is CloseRoundBracket)
                                    {
                                        IsValid2 = false;
                                    }
                                }
                            }
                        }
                        else
                        {
                            IsValid2 = last_added is IOperand;
                        }
                    }
                    else
                    {
                        IsValid2 = last_added is IOperand;
                    }
                    if (IsValid2)
                    {
                        object GenericOperator = tokensOrPatterns[i];
                        // A STAR token here means multiplication, so it is replaced by a new
                        // Operator that carries the STAR's AtePortion and AteResult. The returned
                        // list holds the Operator, while ConsumedParts keeps the original STAR.
                        if (GenericOperator.GetType() == typeof(SQL_Token_Types.Database.STAR))
                        {
                            (GenericOperator) = new Operator() { AtePortion = (tokensOrPatterns[i] as SQL_Token_Types.Database.STAR).AtePortion, AteResult = (tokensOrPatterns[i] as SQL_Token_Types.Database.STAR).AteResult };
                        }
                        AtePortion.Add(GenericOperator);
                        ConsumedParts.Add(tokensOrPatterns[i]);
                        last_added = GenericOperator;
                        IsOperatorPresent = true;
                    }
                    else
                    {
                        Valid = false;
                        break;
                    }
                }
                else if (tokensOrPatterns[i].GetType() == typeof(CloseRoundBracket))
                {
                    // The ')' is consumed only if this expression opened its own bracket and has
                    // content. Otherwise the scan stops before the ')', leaving it to an enclosing
                    // construct.
                    if (last_added != null && IsContained)
                    {
                        ConsumedParts.Add(tokensOrPatterns[i]);
                        i++;
                        break;
                    }
                    else
                    {
                        break;
                    }
                }
                else if (tokensOrPatterns[i].GetType() == typeof(Comma) ||
                    tokensOrPatterns[i].GetType() == typeof(Comparator) ||
                    tokensOrPatterns[i] is IKeyword)
                {
                    // These items end the expression and are not consumed.
                    break;
                }
                else if (tokensOrPatterns[i].GetType() == typeof(OpenRoundBracket)) //This can change original MathExpression
                {
                    // A leading '(' is taken as this expression's own wrapper only if nothing has
                    // been accepted yet, no wrapper was taken before, and the left neighbour is
                    // not a function, where '(' opens the argument list.
                    if (last_added == null && !IsContained && !(leftNeighbour is IFunction))
                    {
                        IsContained = true;
                        ConsumedParts.Add(tokensOrPatterns[i]);
                        i++;
                        if (i >= tokensOrPatterns.Count) { break; }
                        continue;
                    }
                    else if (last_added == null && IsContained)
                    {
                        // A second leading '(' inside a wrapper stops the scan. A '(' after
                        // content sets IsClosingBracketPresent, which rejects the run below.
                        break;
                    }
                    else
                    { IsClosingBracketPresent = true; break; }
                }
                else if (tokensOrPatterns[i].GetType() == typeof(WhiteSpaceSequence))
                {
                    // Whitespace is consumed but not kept. The continue skips the shared i++ at
                    // the bottom because i has already advanced.
                    ConsumedParts.Add(tokensOrPatterns[i]);
                    i++;
                    if (i >= tokensOrPatterns.Count) { break; }
                    continue;
                }
                else
                {
                    Valid = false;
                    break;
                }
                // Shared advance for operands and operators; reaching the end of the list also
                // ends the scan.
                i++;
                if (i >= tokensOrPatterns.Count) { break; }
            }
            // Example: "a + b" gives [a, +, b], which has an operator and ends in an operand, so
            // it is kept. "a" alone has no operator, and "a +" ends in an operator, so both are
            // cleared by these checks.
            if (!Valid) { AtePortion.Clear(); ConsumedParts.Clear(); }
            if (!IsOperatorPresent)
            {
                AtePortion.Clear();
                ConsumedParts.Clear();
            }
            if (IsClosingBracketPresent)
            {
                AtePortion.Clear();
                ConsumedParts.Clear();
            }
            if (!(last_added is IOperand))
            {
                AtePortion.Clear();
                ConsumedParts.Clear();
            }
            Parts = AtePortion;
            return AtePortion;
        }

        /// <summary>
        /// Merges the fields of each part that is a pattern eater; operators and literals add
        /// nothing.
        /// </summary>
        public List<TABLEFIELDSPECIFIER> FieldsInvolved
        {
            get
            {
                List<TABLEFIELDSPECIFIER> l = new List<TABLEFIELDSPECIFIER>();
                foreach (var item in Parts)
                {
                    if (item is ISQLPatternEater)
                    {
                        l.AddRange((item as ISQLPatternEater).FieldsInvolved);
                    }

                }
                return l;
            }
            set { throw new NotSupportedException(); }
        }
        string alias;
        public string Alias { get { return alias; } set { alias = value; } }

        public override string ToString()
        {
            // object.ToString returns the type's full name; the SQL text comes from
            // ToString(Renamer).
            return base.ToString();
        }

        /// <summary>
        /// For each part, reflection looks for a public method whose signature prints as
        /// "System.String ToString(Renamer)" and calls it with the renamer. Other parts use plain
        /// ToString with a leading space, so [a, +, 1] can print as "a + 1". The whole text is put
        /// in brackets when IsContained is set.
        /// </summary>
        public string ToString(Renamer renamer)
        {
            string t = "";
            foreach (object item in Parts)
            {
                Type T1 = item.GetType();
                bool T1_isAnIQuery = false;
                MemberInfo[] T1_members = T1.GetMethods();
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
                if (!T1_isAnIQuery)
                {
                    t += " " + item.ToString();
                }
                else
                {
                    object r = T1.InvokeMember("ToString",
                      System.Reflection.BindingFlags.InvokeMethod,
                     null, item, new object[] { renamer });
                    t += (string)r;
                }
            }
            if (IsContained)
            {
                t = "(" + t + ")";
            }

            return t;
        }
    }
}

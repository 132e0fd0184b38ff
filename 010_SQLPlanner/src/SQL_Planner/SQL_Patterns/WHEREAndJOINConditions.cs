/*
 * Models WHERE and join conditions. CONDITION matches a single operand–comparator–operand
 * comparison. CONDITIONCONTAINER matches a run of condition operands joined by boolean operators,
 * optionally wrapped in brackets. Both are matched through TryEatMixed against a list of tokens or
 * already-built patterns, starting at itsp, and a match is stored in Parts. Their ToString
 * overloads take a renamer and two flags for old-style outer joins. The container passes the
 * renamer and the flags on to its parts through reflection, so each nested condition can add the
 * join markers chosen by the configured SQL standard ID and execution context.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SQL_Planner.Interfaces;
using System.Reflection;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using static SQL_Planner.Utilities;

namespace SQL_Planner.SQL_Patterns
{
    /// <summary>
    /// One comparison with a left side, a comparator, a right side, and an optional boolean
    /// operator that prefixes its text.
    /// </summary>
    public class CONDITION : ISQLPatternEater, IConditionContainerOperand
    {
        /// <summary>
        /// The parser never sets this. It is assigned from outside through BooleanOperator and is
        /// printed before the comparison.
        /// </summary>
        private ISQLEater _booleanOperator;
        private object _LHS;
        private Comparator _comparator;
        private object _RHS;

        public CONDITION()
        {
            this.ConsumedParts = new List<object>();
        }

        #region ISQLPatternEater Members

        public List<object> ConsumedParts { get; set; }

        public List<object> Parts { get; set; }

        public ISQLEater BooleanOperator
        {
            get
            {
                return this._booleanOperator;
            }
            set
            {
                this._booleanOperator = value;
            }
        }

        public object LHS
        {
            get
            {
                return this._LHS;
            }
        }

        public object RHS
        {
            get
            {
                return this._RHS;
            }
        }

        public Comparator Comparator
        {
            get
            {
                return this._comparator;
            }
        }

        public List<ISQLEater> AtePortion{get;set;}

        public PatternEatResult TryEat(List<ISQLEater> sqlParts)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// Returns the operand, comparator and operand when they match, and an empty list
        /// otherwise. ConsumedParts receives every scanned token, including whitespace and the
        /// token that ends the scan, and it is not cleared when the match fails.
        /// </summary>
        public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
        {
            List<object> retVal = new List<object>();
            bool bad = false;
            if (tokensOrPatterns[itsp] is IOperand)
                bad = false;
            else
                bad = true;
            // An operator just before the operand, directly or across one whitespace token, means
            // the operand belongs to a larger expression, so no condition starts here.
            if (!bad && itsp > 0)
            {
                if (tokensOrPatterns[itsp - 1] is Operator)
                    bad = true;
                else
                    if (tokensOrPatterns[itsp - 1] is WhiteSpaceSequence && itsp > 1)
                        if (tokensOrPatterns[itsp - 2] is Operator)
                            bad = true;
            }

            if (!bad)
            {
                retVal.Add(tokensOrPatterns[itsp]);
                this.ConsumedParts.Add(tokensOrPatterns[itsp]);
                // Comparators, matched by exact type only, and operands are kept. Whitespace is
                // skipped. Any other token cancels the match.
                for (int x = itsp + 1; x < tokensOrPatterns.Count; x++)
                {
                    this.ConsumedParts.Add(tokensOrPatterns[x]);
                    if (tokensOrPatterns[x].GetType() == typeof(Comparator) || tokensOrPatterns[x] is IOperand)
                        retVal.Add(tokensOrPatterns[x]);
                    else if (tokensOrPatterns[x].GetType() == typeof(WhiteSpaceSequence))
                        continue;
                    else
                    {
                        retVal.Clear();
                        break;
                    }
                    // Scanning stops once three items are held, so tokens after the right-hand
                    // operand stay unconsumed.
                    if (retVal.Count == 3)
                        break;
                }
                // Shape check: for tokens "a.x", whitespace, "=", whitespace, "5", where both ends
                // are operands, retVal becomes [a.x, =, 5], giving LHS a.x, Comparator "=" and RHS
                // 5. Two operands in a row fail here.
                if (retVal.Count < 3)
                    retVal.Clear();
                else
                    if (!(retVal[0] is IOperand) || retVal[1].GetType() != typeof(Comparator) || !(retVal[2] is IOperand))
                        retVal.Clear();
                    else
                    {
                        this._LHS = retVal[0];
                        this._comparator = (Comparator)retVal[1];
                        this._RHS = retVal[2];
                    }
            }

            this.Parts = retVal;

            return retVal;
        }

        public override string ToString()
        {
            return this.ToString(null, false, false);
        }

        /// <summary>
        /// LHS, Comparator and RHS are used without null checks, so this needs a successful
        /// TryEatMixed first. The two flags switch the comparator and the suffix to old-style
        /// outer-join markers.
        /// </summary>
        public string ToString(Renamer renamer, bool oldStyleLeftJoin, bool oldStyleRightJoin)
        {
            string retValue = "";

            if (this.BooleanOperator != null)
                retValue = this.BooleanOperator.ToString() + " ";
            else
                retValue = "";

            // When the renamer is non-null, an operand of exactly type TABLEFIELDSPECIFIER is
            // passed to it directly. Every other operand, or any operand when there is no renamer,
            // goes through GetCorrectToString.
            if (this.LHS.GetType() == typeof(TABLEFIELDSPECIFIER) && renamer != null)
                retValue += renamer.Invoke(this.LHS as ISQLPatternEater);
            else
                retValue += Utilities.GetCorrectToString(this.LHS, renamer);

            // In old-style mode any comparator is printed as "=". Only standard IDs 1 or 6, with
            // an "=" comparator in the Native context, get " *= " for the left flag or " =* " for
            // the right flag. For example, "a.id" and "b.id" with the left flag under ID 1 in
            // Native give "a.id *= b.id".
            if (oldStyleLeftJoin)
            {
                if (Utilities.EvdaviaSQLStandardID == 1 || Utilities.EvdaviaSQLStandardID == 6)
                    if (this.Comparator.ToString() == "=" && Utilities.CurrentSQLExecutionContext == Utilities.SQLExecutionContext.Native)
                        retValue += " *= ";
                    else
                        retValue += " = ";
                else
                    retValue += " = ";
            }
            else
            if (oldStyleRightJoin)
            {
                if (Utilities.EvdaviaSQLStandardID == 1 || Utilities.EvdaviaSQLStandardID == 6)
                    if (this.Comparator.ToString() == "=" && Utilities.CurrentSQLExecutionContext == Utilities.SQLExecutionContext.Native)
                        retValue += " =* ";
                    else
                        retValue += " = ";
                else
                    retValue += " = ";
            }
            else
                retValue += " " + this.Comparator.ToString() + " ";

            // The right side follows the same renaming rule as the left side.
            if (this.RHS.GetType() == typeof(TABLEFIELDSPECIFIER) && renamer != null)
                retValue += renamer.Invoke(this.RHS as ISQLPatternEater);
            else
                retValue += Utilities.GetCorrectToString(this.RHS, renamer);

            // Old-style suffix after the right side: IDs 4 or 7 add " (+) " only in the Native
            // context, and ID 5 adds " + " in any context. So ID 4 in Native with the left flag
            // gives "a.id = b.id (+) ".
            if (oldStyleLeftJoin)
            {
                if (Utilities.EvdaviaSQLStandardID == 4 || Utilities.EvdaviaSQLStandardID == 7)
                    if (Utilities.CurrentSQLExecutionContext == Utilities.SQLExecutionContext.Native)
                        retValue += " (+) ";
                if (Utilities.EvdaviaSQLStandardID == 5)
                    retValue += " + ";
            }
            if (oldStyleRightJoin)
            {
                if (Utilities.EvdaviaSQLStandardID == 4 || Utilities.EvdaviaSQLStandardID == 7)
                    if (Utilities.CurrentSQLExecutionContext == Utilities.SQLExecutionContext.Native)
                        retValue += " (+) ";
                if (Utilities.EvdaviaSQLStandardID == 5)
                    retValue += " + ";
            }

            return retValue;
        }

        #endregion

        #region IDoInvolveFields Members


        /// <summary>
        /// Collects fields from whichever sides are pattern eaters. Literal operands add nothing.
        /// </summary>
        public List<TABLEFIELDSPECIFIER> FieldsInvolved
        {
            get
            {
                List<TABLEFIELDSPECIFIER> retVal = new List<TABLEFIELDSPECIFIER>();

                if (this.LHS is ISQLPatternEater)
                    retVal.AddRange((this.LHS as ISQLPatternEater).FieldsInvolved);

                if (this.RHS is ISQLPatternEater)
                    retVal.AddRange((this.RHS as ISQLPatternEater).FieldsInvolved);

                return retVal;
            }
            set
            {
                throw new NotImplementedException();
            }
        }

        #endregion
    }

    /// <summary>
    /// A sequence of conditions or nested containers joined by boolean operators, optionally
    /// enclosed in one pair of brackets. Parts holds the operands and operators in order, without
    /// whitespace.
    /// </summary>
    public class CONDITIONCONTAINER : ISQLPatternEater, IConditionContainerOperand
    {
        public CONDITIONCONTAINER()
        {
            this.ConsumedParts = new List<object>();
        }

        /// <summary>
        /// Set when an opening bracket was taken at the start of a match. It makes ToString add
        /// brackets and lets the matching closing bracket be consumed.
        /// </summary>
        public Boolean IsContained { get; set; }

        #region ISQLPatternEater Members

        public List<object> ConsumedParts { get; set; }

        public List<object> Parts { get; set; }

        public List<ISQLEater> AtePortion{get;set;}

        public PatternEatResult TryEat(List<ISQLEater> sqlParts)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// Walks forward from itsp and accepts operand, operator, operand, … in alternation. Trace:
        /// "(", c1, whitespace, AND, whitespace, c2, ")" with a non-IIF left neighbour and AND an
        /// IBooleanOperator. The bracket sets IsContained, retVal becomes [c1, AND, c2], and all
        /// seven tokens are consumed, including ")".
        /// </summary>
        public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
        {
            List<object> retVal = new List<object>();

            int x = itsp;
            bool abortcondition = true;
            bool bracketBad = false;
            // hint is the last accepted operand or operator. It drives the alternation: an operand
            // may come first or after an operator, and an operator only after an operand.
            object hint = null;
            while (true)
            {
                // A second operand in a row, such as two conditions without an operator between
                // them, abandons the whole match.
                if (tokensOrPatterns[x] is IConditionContainerOperand)
                {
                    if (hint == null)
                    {
                        retVal.Add(tokensOrPatterns[x]);
                        this.ConsumedParts.Add(tokensOrPatterns[x]);
                        hint = tokensOrPatterns[x];
                    }
                    else
                        if (hint is IBooleanOperator)
                        {
                            retVal.Add(tokensOrPatterns[x]);
                            this.ConsumedParts.Add(tokensOrPatterns[x]);
                            hint = tokensOrPatterns[x];
                        }
                        else
                        {
                            abortcondition = false;
                            break;
                        }
                }

                else
                    if (tokensOrPatterns[x] is IBooleanOperator)
                    if (hint != null)
                    {
                        // A boolean operator is accepted only after an operand. One at the start,
                        // or two in a row, abandons the match.
                        if (hint is IConditionContainerOperand)
                        {
                            IBooleanOperator ibo = tokensOrPatterns[x] as IBooleanOperator;
                            retVal.Add(ibo);
                            this.ConsumedParts.Add(tokensOrPatterns[x]);
                            hint = ibo;
                        }
                        else
                        {
                            abortcondition = false;
                            break;
                        }
                    }
                    else
                    {
                        abortcondition = false;
                        break;
                    }
                else
                    if (tokensOrPatterns[x].GetType() == typeof(CloseRoundBracket))
                    {
                        // A closing bracket ends the scan. It is consumed only when something was
                        // matched and an opening bracket was taken, so a bracket belonging to an
                        // outer construct is left for the caller.
                        if (hint != null)
                        {
                            if (this.IsContained)
                            {
                                this.ConsumedParts.Add(tokensOrPatterns[x]);
                                x++;
                            }
                        }
                        break;
                    }
                    else
                        if (tokensOrPatterns[x].GetType() == typeof(Comma) || tokensOrPatterns[x] is IKeyword)
                            break;
                        else
                            if (tokensOrPatterns[x].GetType() == typeof(OpenRoundBracket))
                            {
                                // An opening bracket is taken as this container's own bracket only
                                // before anything was matched, only once, and not when the left
                                // neighbour is an IIF token, where the bracket belongs to that
                                // call.
                                if (hint == null && !this.IsContained && !(leftNeighbour is Evdavia.UNISQL.SQL_Token_Types.NonSQLFunctions.IIF))
                                {
                                    this.IsContained = true;
                                    this.ConsumedParts.Add(tokensOrPatterns[x]);
                                    x++;
                                    if (x >= tokensOrPatterns.Count)
                                        break;
                                    continue;
                                }
                                else
                                    if (hint == null && this.IsContained)
                                        break;
                                    else
                                    {
                                        // A bracket after an operand or operator would start a
                                        // nested group that has not been matched yet, so the whole
                                        // attempt is rejected.
                                        bracketBad = true;
                                        break;
                                    }
                            }
                            else
                                if (tokensOrPatterns[x].GetType() == typeof(WhiteSpaceSequence))
                                {
                                    // Whitespace is consumed but never added to retVal, so Parts
                                    // alternates strictly between operands and operators.
                                    this.ConsumedParts.Add(tokensOrPatterns[x]);
                                    x++;
                                    if (x >= tokensOrPatterns.Count)
                                        break;
                                    continue;
                                }

                                else
                                {
                                    abortcondition = false;
                                    break;
                                }
                // Advance to the next token, and stop cleanly at the end of the list.
                x++;
                if (x >= tokensOrPatterns.Count)
                    break;
            }

            // Either failure flag empties both retVal and ConsumedParts, so a failed attempt
            // leaves no partial consumption.
            if (!abortcondition)
            {
                retVal.Clear();
                this.ConsumedParts.Clear();
            }
            else
                if (bracketBad)
                {
                    retVal.Clear();
                    this.ConsumedParts.Clear();
                }
                else
                    if (retVal.Count == 1)
                        if (retVal[0].GetType() == typeof(CONDITIONCONTAINER))
                        {
                            // A result that is just one container is dropped, so a container never
                            // simply wraps another container.
                            retVal.Clear();
                            this.ConsumedParts.Clear();
                        }
            this.Parts = retVal;

            return retVal;
        }

        #endregion

        #region IDoInvolveFields Members

        /// <summary>
        /// Recurses into parts whose exact type is CONDITION or CONDITIONCONTAINER. Parts must
        /// already be set by TryEatMixed.
        /// </summary>
        public List<TABLEFIELDSPECIFIER> FieldsInvolved
        {
            get
            {
                List<TABLEFIELDSPECIFIER> retVAL = new List<TABLEFIELDSPECIFIER>();

                foreach (var part in this.Parts)
                {
                    if (part.GetType() == typeof(CONDITION))
                        retVAL.AddRange((part as CONDITION).FieldsInvolved);
                    if (part.GetType() == typeof(CONDITIONCONTAINER))
                        retVAL.AddRange((part as CONDITIONCONTAINER).FieldsInvolved);
                }

                return retVAL;
            }
            set
            {
                throw new NotImplementedException();
            }
        }

        #endregion

        public override string ToString()
        {
            return this.ToString(null, false, false);
        }

        public string ToString(bool oldStyleLeftJoin, bool oldStyleRightJoin)
        {
            return this.ToString(null, oldStyleLeftJoin, oldStyleRightJoin);
        }

        public string ToString(Renamer renamer)
        {
            return this.ToString(renamer, false, false);
        }

        /// <summary>
        /// Each part is printed with the richest ToString overload it offers, found by reflection.
        /// This way nested conditions receive the renamer and both join flags, while other parts
        /// print with their own ToString.
        /// </summary>
        public string ToString(Renamer renamer, bool oldStyleLeftJoin, bool oldStyleRightJoin)
        {
            string retValue = "";

            foreach (object part in this.Parts)
            {
                Type t = part.GetType();
                bool overloaded = false;
                bool overloadedWithJoinFlags = false;
                //get me the method info
                MemberInfo[] memberInfo = t.GetMethods();
                if (memberInfo != null)
                {
                    foreach (MemberInfo memberInfoItem in memberInfo)
                    {
                        // Overloads are detected by the printed method signature, so they match
                        // only if the delegate type name prints as "Renamer".
                        if (memberInfoItem.ToString() == "System.String ToString(Renamer)")
                        {
                            overloaded = true;
                            break;
                        }
                    }
                    foreach (MemberInfo memberInfoItem in memberInfo)
                    {
                        if (memberInfoItem.ToString() == "System.String ToString(Renamer, Boolean, Boolean)")
                        {
                            overloadedWithJoinFlags = true;
                            break;
                        }
                    }
                }

                // The three-argument overload takes precedence over the renamer-only overload, so
                // old-style join markers reach nested conditions even when both overloads exist.
                if (!overloaded && !overloadedWithJoinFlags)
                    retValue += " " + part.ToString() + " ";
                else
                    if (overloadedWithJoinFlags)
                    {
                        object partText = t.InvokeMember("ToString", BindingFlags.InvokeMethod | BindingFlags.Default, null, part, new object[] { renamer, oldStyleLeftJoin, oldStyleRightJoin });
                        retValue += " " + (string)partText + " ";
                    }
                    else
                    {
                        object partText = t.InvokeMember("ToString", BindingFlags.InvokeMethod | BindingFlags.Default, null, part, new object[] { renamer });
                        retValue += " " + (string)partText + " ";
                    }
            }

            // Each part is padded with a space on both sides. For example, c1, AND and c2 in a
            // contained group print as "( c1  AND  c2 )".
            if (this.IsContained)
                retValue = "(" + retValue + ")";

            return retValue;
        }
    }
}

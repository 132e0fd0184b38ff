/*
 * Recognises a parenthesised, comma-separated list of values that comes right after a comparator,
 * and turns it into a single operand. TryEatMixed looks at the token at itsp and one or two tokens
 * to its left. It collects values, commas and whitespace up to the first closing bracket, then
 * checks that they alternate properly. On success it stores a whitespace-free text form, appends
 * the tokens to ConsumedParts, and returns the non-whitespace tokens. On failure it returns an
 * empty list. The type counts as an IOperand, but it has no alias and involves no fields.
 */
using System;
using System.Collections.Generic;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using SQL_Planner.SQL_Token_Types.Keywords;
using static SQL_Planner.Utilities;

namespace SQL_Planner.SQL_Patterns
{
    public class CommaSeparatedValueList : ISQLPatternEater, IOperand
    {
        public CommaSeparatedValueList()
        {
            this.ConsumedParts = new List<object>();
        }
        public List<object> ConsumedParts { get; set; }
        public List<object> Parts { get; set; }

        /// <summary>
        /// Text of the last successful match, with whitespace tokens dropped. It stays null until a
        /// match succeeds, so ToString() returns null before then.
        /// </summary>
        private string _CSVString { get; set; }
        
        #region ISQLPatternEater Members

        public List<ISQLEater> AtePortion{get;set;}

        public override string ToString()
        {
            return this.ToString(null);
        }

        /// <summary>
        /// When a renamer is given, its result replaces the stored text completely.
        /// </summary>
        public string ToString(Utilities.Renamer renamer)
        {
            if (renamer != null)
                return renamer(this);
            return this._CSVString;
        }

        public PatternEatResult TryEat(List<ISQLEater> sqlParts)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// The token at itsp must be the opening bracket. The returned list holds the matched
        /// tokens without whitespace, and it is empty when the input does not match.
        /// </summary>
        public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
        {
            List<object> retVal = new List<object>();

            List<object> capturedConditions = new List<object>();

            bool abort = false;

            // Requiring itsp >= 2 keeps both look-backs in range. Checking both itsp - 1 and itsp
            // - 2 lets one whitespace token sit between the comparator and the bracket. At least
            // three tokens from itsp are needed for bracket, value and something after it.
            if (tokensOrPatterns.Count - itsp >= 3 && itsp >= 2)
                if (tokensOrPatterns[itsp - 1] is Comparator || tokensOrPatterns[itsp - 2] is Comparator)
                    if (tokensOrPatterns[itsp] is OpenRoundBracket)
                        if (tokensOrPatterns[itsp + 1] is IValue || (tokensOrPatterns[itsp + 1] is WhiteSpaceSequence && tokensOrPatterns[itsp + 2] is IValue))
                        {
                            // startPos becomes the index just after the first value. It is itsp +
                            // 2 when the value follows the bracket directly, and itsp + 3 when
                            // whitespace comes between them.
                            int startPos = itsp;
                            capturedConditions.Add(tokensOrPatterns[itsp]);
                            if (tokensOrPatterns[itsp + 1] is IValue)
                            {
                                capturedConditions.Add(tokensOrPatterns[itsp + 1]);
                                startPos = itsp + 2;
                            }
                            if (tokensOrPatterns[itsp + 1] is WhiteSpaceSequence && tokensOrPatterns[itsp + 2] is IValue)
                            {
                                capturedConditions.Add(tokensOrPatterns[itsp + 1]);
                                capturedConditions.Add(tokensOrPatterns[itsp + 2]);
                                startPos = itsp + 3;
                            }
                            // At least one token must follow the first value, because the closing
                            // bracket has to appear somewhere after it. Otherwise retVal stays
                            // empty.
                            if (startPos <= tokensOrPatterns.Count - 1)
                            {
                                // In this method abort == true means the list is still acceptable.
                                // Any token that is not a bracket, value, comma or whitespace sets
                                // it back to false and ends the scan.
                                abort = true;
                                for (int t = startPos; t < tokensOrPatterns.Count; t++)
                                {
                                    if (tokensOrPatterns[t] is CloseRoundBracket)
                                    {
                                        capturedConditions.Add(tokensOrPatterns[t]);
                                        break;
                                    }
                                    else if (tokensOrPatterns[t] is IValue)
                                    {
                                        capturedConditions.Add(tokensOrPatterns[t]);
                                    }
                                    else if (tokensOrPatterns[t] is Comma)
                                    {
                                        capturedConditions.Add(tokensOrPatterns[t]);
                                    }
                                    else if (tokensOrPatterns[t] is WhiteSpaceSequence)
                                    {
                                        capturedConditions.Add(tokensOrPatterns[t]);
                                    }
                                    else
                                    {
                                        abort = false;
                                        break;
                                    }
                                }
                                // Second pass over the captured tokens: each non-whitespace token
                                // is compared with the nearest earlier non-whitespace token, to
                                // catch sequences like "(1 2)" or "(1,,2)".
                                if (abort)
                                {
                                    for (int t = 0; t < capturedConditions.Count; t++)
                                    {
                                        if (!(capturedConditions[t] is OpenRoundBracket))
                                        {
                                            // The walk back always stops by index 0, because the
                                            // first captured token is the opening bracket, which
                                            // is not whitespace.
                                            int p = t - 1;
                                            while (capturedConditions[p] is WhiteSpaceSequence)
                                                p--;
                                            // A value must follow "(" or a comma. A comma must
                                            // follow a value. ")" must follow a value, so "()" and
                                            // a trailing comma are both rejected.
                                            if (capturedConditions[t] is IValue && !(capturedConditions[p] is OpenRoundBracket) && !(capturedConditions[p] is Comma))
                                            {
                                                abort = false;
                                                break;
                                            }
                                            if (capturedConditions[t] is Comma && !(capturedConditions[p] is IValue))
                                            {
                                                abort = false;
                                                break;
                                            }
                                            if (capturedConditions[t] is CloseRoundBracket && !(capturedConditions[p] is IValue))
                                            {
                                                abort = false;
                                                break;
                                            }
                                        }
                                    }
                                    if (abort)
                                    {

                                        // Worked case: tokens that print as "(", "1", ",",
                                        // whitespace, "2", ")" give _CSVString "(1,2)".
                                        // ConsumedParts gets all six tokens, and retVal gets the
                                        // five without the whitespace.
                                        this._CSVString = "";
                                        for (int t = 0; t < capturedConditions.Count; t++)
                                        {
                                            if (!(capturedConditions[t] is WhiteSpaceSequence))
                                                this._CSVString += capturedConditions[t].ToString();
                                            ConsumedParts.Add(capturedConditions[t]);
                                            if (capturedConditions[t] is OpenRoundBracket || capturedConditions[t] is IValue || capturedConditions[t] is Comma || capturedConditions[t] is CloseRoundBracket)
                                                retVal.Add(capturedConditions[t]);
                                        }
                                    }
                                    else
                                        retVal.Clear();
                                }
                            }
                        }

            return retVal;
        }

        #endregion


        #region IDoInvolveFields Members


        /// <summary>
        /// A value list refers to no table fields, so the getter returns a new empty list each
        /// time.
        /// </summary>
        public List<TABLEFIELDSPECIFIER> FieldsInvolved
        {
            get
            {
                return new List<TABLEFIELDSPECIFIER>();
            }
            set
            {
                throw new NotImplementedException();
            }
        }

        #endregion


        #region IOperand Members

        /// <summary>
        /// Both reading and writing Alias throw, so code that handles generic operands must not ask
        /// a value list for an alias.
        /// </summary>
        public string Alias
        {
            get
            {
                throw new Exception("Alias not allowed on " + this.GetType().Name);
            }
            set
            {
                throw new Exception("Alias not allowed on " + this.GetType().Name);
            }
        }

        #endregion
    }
}

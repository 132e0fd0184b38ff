/*
 * Matches one-argument function calls in a mixed list of tokens and already-built patterns,
 * starting at a given position, and writes the matched call back as SQL text. TryEatMixed collects
 * the call's pieces into a list, skipping whitespace, then checks their order; on success it
 * records the function and argument, and an empty returned list means no match. CAST has its own
 * branch that also accepts AS and a data type with one or two optional size numbers. Those are
 * folded into a text suffix, so the kept parts have the same four-piece shape as other calls.
 * ToString reads what a match recorded.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Evdavia.UNISQL.Interfaces;
using Evdavia.UNISQL.SQL_Token_Types.Functions;
using Evdavia.UNISQL.SQL_Token_Types.NonSQLFunctions;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using SQL_Planner.SQL_Token_Types.Keywords;
using SQL_Planner.SQL_Token_Types.Literals;

namespace SQL_Planner.SQL_Patterns._1Arg_Functions
{
    /// <summary>
    /// Implements the pattern-eater contract only through TryEatMixed; the list-based TryEat and
    /// the FieldsInvolved setter both throw NotSupportedException.
    /// </summary>
    public class _1ArgFunction : ISQLPatternEater, IFunction, IOperand
    {
        public _1ArgFunction() {
            ConsumedParts = new List<object>();
        }
        /// <summary>
        /// Every token TryEatMixed visits is appended here, including whitespace and the token that
        /// ended a failed match. Nothing is removed when a match fails, and the list is created
        /// once per instance, so repeated calls keep adding to it.
        /// </summary>
        public List<object> ConsumedParts { get; set; }
        //Parts e.g. [PatterForA, PatternForTheFunction, PatternForB] - filled and assigned ONLY by TryEatMixed
        public List<object> Parts { get; set; }
        public IFunction1Arg Function { get; set; }
        /// <summary>
        /// Holds the matched operand from position 2 of the parts. It may be a nested pattern, such
        /// as another function, which FieldsInvolved and ToString then descend into.
        /// </summary>
        public object Argument { get; set; }
        /// <summary>
        /// Set only by a successful CAST match, to the text that follows the operand, e.g. "AS INT"
        /// or "AS DECIMAL(10,2)". It stays null for other functions, so ToString adds nothing for
        /// them.
        /// </summary>
        private String ArgumentAugmenter { get; set; }
        public List<ISQLEater> AtePortion
        {
            get;
            set;
        }

        /// <summary>
        /// Always throws; this pattern is matched only by TryEatMixed.
        /// </summary>
        public PatternEatResult TryEat(List<ISQLEater> sqlParts)
        {
            throw new NotSupportedException();
        }



        /// <summary>
        /// Returns the matched pieces, also stored in Parts, or an empty list when the tokens at
        /// itsp do not form a call; Function and Argument are assigned only on a match. If the
        /// token at itsp is neither CAST nor another one-argument function, nothing is consumed and
        /// an empty list comes back.
        /// </summary>
        public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
        {
            List<object> pp = new List<object>();
            if (tokensOrPatterns[itsp] is CAST)
            {
                // Tracks the last data-type token seen. Whether it is a one- or two-dimension type
                // decides how many pieces the CAST must reach.
                IDataType dataType = null;
                pp.Add(tokensOrPatterns[itsp]);
                ConsumedParts.Add(tokensOrPatterns[itsp]);
                for (int i = itsp + 1; i < tokensOrPatterns.Count; i++) //loop through the rest of the glued parts / bits from the position of the Function call
                {
                    ConsumedParts.Add(tokensOrPatterns[i]);
                    // Only brackets, operands, data types, AS and commas are kept; any other
                    // non-whitespace token aborts the whole match.
                    if (tokensOrPatterns[i].GetType() == typeof(OpenRoundBracket) || tokensOrPatterns[i] is IOperand || (tokensOrPatterns[i] is IDataType) || (tokensOrPatterns[i] is AS) || tokensOrPatterns[i] is Comma || tokensOrPatterns[i].GetType() == typeof(CloseRoundBracket))
                    {
                        if (tokensOrPatterns[i] is IDataType) dataType = (tokensOrPatterns[i] as IDataType);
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

                    //close the function once CAST(operand AS type), CAST(operand AS type(n)) or CAST(operand AS type(n,m)) is complete
                    if ((pp.Count == 6 && !(dataType is IDataType_1Dimension) && !(dataType is IDataType_2Dimension)) ||
                        (pp.Count == 6 && (dataType is IDataType_1Dimension || dataType is IDataType_2Dimension) && pp[5] is CloseRoundBracket) || (pp.Count == 9 && dataType is IDataType_1Dimension) || (pp.Count == 11 && dataType is IDataType_2Dimension))
                    {
                        // Stopping points: CAST ( x AS T ) is six pieces for an unsized T. A sized
                        // T written without size, CAST ( x AS T ), also stops at six once piece 5
                        // is the closing bracket. CAST ( x AS T ( 10 ) ) stops at nine for a
                        // one-dimension T, and CAST ( x AS T ( 10 , 2 ) ) stops at eleven for a
                        // two-dimension T.
                        break;
                    }
                }

                //if we have the pattern for the ordered eats - set it as a field
                bool is1DimensionType = false;
                bool is2DimensionType = false;
                if (dataType is IDataType_1Dimension && pp.Count >= 6)
                {
                    // A sized type counts as sized only when its own opening bracket sits at piece
                    // 5. CAST(x AS T) with a one-dimension T therefore stays in the plain
                    // six-piece shape.
                    is1DimensionType = pp[5] is OpenRoundBracket;
                }
                if (dataType is IDataType_2Dimension && pp.Count >= 6)
                {
                    is2DimensionType = pp[5] is OpenRoundBracket;
                }
                // Too few pieces for the detected shape means the tokens ran out before the call
                // closed, so the match is dropped.
                if (pp.Count < 6 && !is1DimensionType && !is2DimensionType)
                {
                    pp.Clear();
                }
                else if (pp.Count < 9 & is1DimensionType)
                {
                    pp.Clear();
                }
                else if (pp.Count < 11 & is2DimensionType)
                {
                    pp.Clear();
                }
                else
                {
                    bool patternMatches = true;
                    // Each shape is now checked piece by piece, because the loop only filtered
                    // token kinds and did not enforce their order.
                    if (!is1DimensionType && !is2DimensionType)
                    {
                        if (!(pp[0] is IFunction1Arg && pp[1].GetType() == typeof(OpenRoundBracket) && pp[2] is IOperand && pp[3] is AS && pp[4] is IDataType &&
                            pp[5].GetType() == typeof(CloseRoundBracket)))
                        {
                            pp.Clear(); patternMatches = false;
                        }

                    }
                    if (patternMatches && is1DimensionType)
                    {
                        if (!(pp[0] is IFunction1Arg && pp[1].GetType() == typeof(OpenRoundBracket) && pp[2] is IOperand && pp[3] is AS && pp[4] is IDataType &&
                            pp[5] is OpenRoundBracket && pp[6] is NumberLiteral && pp[7] is CloseRoundBracket &&
                            pp[8].GetType() == typeof(CloseRoundBracket)))
                        {
                            pp.Clear(); patternMatches = false;
                        }
                    }
                    if (patternMatches && is2DimensionType)
                    {
                        if (!(pp[0] is IFunction1Arg && pp[1].GetType() == typeof(OpenRoundBracket) && pp[2] is IOperand && pp[3] is AS && pp[4] is IDataType &&
                            pp[5] is OpenRoundBracket && pp[6] is NumberLiteral && pp[7] is Comma && pp[8] is NumberLiteral && pp[9] is CloseRoundBracket &&
                            pp[10].GetType() == typeof(CloseRoundBracket)))
                        {
                            pp.Clear(); patternMatches = false;
                        }
                    }

                    if (patternMatches)
                    {
                        Function = ((IFunction1Arg)pp[0]);
                        Argument = pp[2]; //whatever the function applies to (can also be a nested function)
                        // Example: CAST(x AS DECIMAL(10,2)) yields "AS DECIMAL(10,2)", built from
                        // each token's own ToString for the type and the numbers.
                        ArgumentAugmenter = "AS " + pp[4].ToString();
                        if (is1DimensionType)
                        {
                            ArgumentAugmenter = ArgumentAugmenter + "(" + pp[6].ToString() + ")";
                        }
                        if (is2DimensionType)
                        {
                            ArgumentAugmenter = ArgumentAugmenter + "(" + pp[6].ToString() + "," + pp[8].ToString() + ")";
                        }
                        // Removes the AS, the type and any size pieces from index 3 (2, 5 or 7 of
                        // them), leaving [CAST, (, operand, )] like an ordinary call. Their text
                        // now lives in ArgumentAugmenter.
                        if (!is1DimensionType && !is2DimensionType)
                            pp.RemoveRange(3, 2);
                        else if (is1DimensionType)
                            pp.RemoveRange(3, 5);
                        else if (is2DimensionType)
                            pp.RemoveRange(3, 7);
                    }
                }
            }
            else if (tokensOrPatterns[itsp] is IFunction1Arg)
            {
                // Plain one-argument call: only brackets and operands are accepted, so a comma or
                // a keyword inside the brackets ends the match.
                pp.Add(tokensOrPatterns[itsp]);
                ConsumedParts.Add(tokensOrPatterns[itsp]);
                for (int i = itsp + 1; i < tokensOrPatterns.Count; i++) //loop through the rest of the glued parts / bits from the position of the Function call
                {
                    ConsumedParts.Add(tokensOrPatterns[i]);
                    if (tokensOrPatterns[i].GetType() == typeof(OpenRoundBracket) || tokensOrPatterns[i] is IOperand || tokensOrPatterns[i].GetType() == typeof(CloseRoundBracket))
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

                    //close the function if we have all of Function + "(" + argument + ")" = 4 parts in that order
                    if (pp.Count == 4)
                    {
                        // Stops at the fourth piece, so later tokens are not visited.
                        break;
                    }
                }

                //if we have the pattern for the ordered eats - set it as a field
                if (pp.Count < 4)
                {
                    // The tokens ran out before four pieces were collected, e.g. F ( x with no
                    // closing bracket.
                    pp.Clear();

                }
                else if (!(pp[0] is IFunction1Arg && pp[1].GetType() == typeof(OpenRoundBracket) && pp[2] is IOperand && pp[3].GetType() == typeof(CloseRoundBracket)))
                {
                    // The right kinds in the wrong order are rejected here, e.g. F ( ) x, where
                    // piece 2 is a bracket rather than an operand.
                    pp.Clear();
                }
                else
                {
                    Function = ((IFunction1Arg)pp[0]);
                    Argument = pp[2]; //whatever the function applies to (can also be a nested function)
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
                // Only a pattern argument can contribute table fields; a bare token yields an
                // empty list. The list is rebuilt on each read.
                if (Argument is ISQLPatternEater)
                {
                    fi.AddRange(((ISQLPatternEater)Argument).FieldsInvolved);
                }
                return fi;
            }
            // Fields cannot be assigned; they are always derived from the argument.
            set { throw new NotSupportedException(); }
        }

        //reassemble the parts
        public override string ToString()
        {
            return ToString(null);
        }

        /// <summary>
        /// Requires a successful match, since Function is null otherwise. Some functions get a
        /// leading argument inserted after the bracket: date-part functions get the part name, and
        /// conversion functions get a target type. For example, a CINT call on x renders as the
        /// function's text followed by (int,x).
        /// </summary>
        public string ToString(Utilities.Renamer renamer)
        {
            string a = "";
            a += Function.ToString();
            a += "(";
            if (Function is YEAR)
            {
                a += "year,";
            }
            if (Function is MONTH)
            {
                a += "month,";
            }
            if (Function is DAY)
            {
                a += "day,";
            }
            // These three checks compare exact types, so derived types do not match them; the
            // other checks use is and also match derived types.
            if (Function.GetType() == typeof(TODECIMAL))
            {
                a += "numeric,";
            }
            if (Function.GetType() == typeof(TOLONG))
            {
                a += "int,";
            }
            if (Function.GetType() == typeof(TOSTRING))
            {
                a += "nvarchar,";
            }
            if (Function is CBOOL)
            {
                a += "int,";
            }
            if (Function is CDATE)
            {
                a += "datetime,";
            }
            if (Function is CINT)
            {
                a += "int,";
            }
            if (Function is CLNG)
            {
                a += "int,";
            }
            if (Function is CSTR)
            {
                a += "nvarchar,";
            }
            // The renamer is passed down so that nested patterns can rename their fields; with the
            // parameterless ToString it is null.
            a += Utilities.GetCorrectToString(Argument, renamer);

            // Only CAST sets this, so a CAST of x to DECIMAL(10,2) renders its brackets as (x AS
            // DECIMAL(10,2)).
            if (ArgumentAugmenter != null)
            {
                a += " " + ArgumentAugmenter;
            }
            a += ")";
            return a;
        }
        public string Alias { get; set; }
    }
}

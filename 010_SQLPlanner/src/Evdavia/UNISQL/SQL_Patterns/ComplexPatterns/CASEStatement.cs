/*
 * Recognises a SQL CASE ... END expression in a mixed list of raw tokens and already-built
 * patterns, starting at a CASE token. TryEatMixed works in two passes: it first gathers the
 * candidate run of items, then checks that run clause by clause, filling WHENs, THENs and ELSE. If
 * the shape is wrong it clears all of that state and returns an empty list. FieldsInvolved and
 * ToString(Renamer) read only the lists the last TryEatMixed call filled. The class is itself an
 * IOperand, so a parsed CASE can fill an operand slot in other patterns that test for IOperand.
 */
using System;
using System.Collections.Generic;
using SQL_Planner;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using SQL_Planner.SQL_Token_Types.Keywords;
using Renamer = SQL_Planner.Utilities.Renamer;

namespace Evdavia.UNISQL.SQL_Patterns.ComplexPatterns
{
    public class CASEStatement : ISQLPatternEater, IOperand, IArgument
    {
        public CASEStatement()
        {
            // The lists start empty so TryEatMixed can add to them straight away, and
            // FieldsInvolved and ToString see no clauses before a parse.
            this.ConsumedParts = new List<object>();
            this.WHENs = new List<CONDITIONCONTAINER>();
            this.THENs = new List<IOperand>();
        }
        /// <summary>
        /// Holds every item the scan walked past, including whitespace and the item that stopped
        /// it, while the returned list keeps only the meaningful items.
        /// </summary>
        public List<object> ConsumedParts { get; set; }

        public List<object> Parts { get; set; }

        /// <summary>
        /// WHENs and THENs are parallel lists: THENs[i] is the result of condition WHENs[i].
        /// FieldsInvolved and ToString index both with the same i, so they must stay the same
        /// length.
        /// </summary>
        public List<CONDITIONCONTAINER> WHENs { get; set; }
        public List<IOperand> THENs { get; set; }
        /// <summary>
        /// Can be null
        /// </summary>
        public IOperand ELSE { get; set; }

        public List<ISQLEater> AtePortion { get; set; }

        /// <summary>
        /// Only the mixed-list entry point TryEatMixed is supported for this pattern.
        /// </summary>
        public PatternEatResult TryEat(List<ISQLEater> sqlParts)
        {
            throw new NotSupportedException();
        }
        public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
        {
            // This local list shadows the AtePortion property, which this method leaves untouched.
            List<object> AtePortion = new List<object>();

            // Uses exact type equality, so only an item whose runtime type is CASE starts a match;
            // otherwise an empty list is returned.
            if (tokensOrPatterns[itsp].GetType() == typeof(CASE))
            {
                AtePortion.Add(tokensOrPatterns[itsp]);
                ConsumedParts.Add(tokensOrPatterns[itsp]);
                for (int i = itsp + 1; i < tokensOrPatterns.Count; i++)
                {
                    ConsumedParts.Add(tokensOrPatterns[i]);
                    // The IOperand test uses 'is', so nested patterns such as another
                    // CASEStatement or a MathExpression count as operands here.
                    if (tokensOrPatterns[i].GetType() == typeof(WHEN)
                       || tokensOrPatterns[i].GetType() == typeof(CONDITIONCONTAINER)
                       || tokensOrPatterns[i].GetType() == typeof(THEN)
                       || tokensOrPatterns[i] is IOperand
                       || tokensOrPatterns[i].GetType() == typeof(ELSE)
                       || tokensOrPatterns[i].GetType() == typeof(END)
                       )
                    {
                        AtePortion.Add(tokensOrPatterns[i]);
                    }
                    else if (tokensOrPatterns[i].GetType() == typeof(WhiteSpaceSequence))
                    {
                        // Whitespace is left out of the returned list but has already been added
                        // to ConsumedParts.
                        continue;
                    }
                    else
                    {
                        // Any other kind of item voids the whole candidate run.
                        AtePortion.Clear(); break;
                    }
                    // The scan stops at the first END. If the list runs out before any END, the
                    // last collected item is not END and the check below clears the run.
                    if (tokensOrPatterns[i].GetType() == typeof(END))
                    {
                        break;
                    }
                }
                if (AtePortion.Count > 0)
                {
                    // Example: for "CASE WHEN c THEN 1 END" the run is [CASE, WHEN, c, THEN, 1,
                    // END], with 6 items. It survives this check because it starts with CASE and
                    // ends with END.
                    if (AtePortion[0].GetType() != typeof(CASE) || AtePortion[AtePortion.Count - 1].GetType() != typeof(END))
                    {
                        AtePortion.Clear();
                    }
                    if (AtePortion.Count > 0)
                    {
                        bool Valid = true;
                        // j starts at 1 to skip CASE. Each pass reads one clause, and the loop
                        // stops when j reaches the last index, which holds END.
                        int j = 1;
                        do
                        {
                            if (AtePortion[j].GetType() == typeof(WHEN))
                            {
                                // A WHEN clause needs four items plus END after them. For the
                                // 6-item example, j=1 gives 4 >= 5, which is false, so the clause
                                // is read. j then becomes 5, which ends the loop as valid.
                                if (j + 3 >= AtePortion.Count - 1) { Valid = false; break; }
                                if (AtePortion[j + 1].GetType() == typeof(CONDITIONCONTAINER) &&
                                   AtePortion[j + 2].GetType() == typeof(THEN) &&
                                   AtePortion[j + 3] is IOperand)
                                {
                                    WHENs.Add(AtePortion[j + 1] as CONDITIONCONTAINER);
                                    THENs.Add(AtePortion[j + 3] as IOperand);
                                }
                                j = j + 4;
                            }
                            else if (AtePortion[j].GetType() == typeof(ELSE))
                            {
                                // An ELSE needs an operand and then END. With [..., ELSE, x, END],
                                // j+1 is Count-2, so this check passes.
                                if (j + 1 >= AtePortion.Count - 1) { Valid = false; break; }
                                if (AtePortion[j + 1] is IOperand)
                                {
                                    ELSE = AtePortion[j + 1] as IOperand;
                                }
                                j = j + 2;
                                // Only END may follow the ELSE operand. The continue jumps to the
                                // loop test, where j equals Count-1 and the loop ends.
                                if (AtePortion[j].GetType() == typeof(END))
                                {
                                    continue;
                                }
                                else { Valid = false; break; }

                            }
                            else { Valid = false; break; }
                        } while (j < AtePortion.Count - 1);
                        // On a bad shape, all parsed state is reset so the object reports no
                        // match.
                        if (!Valid) { AtePortion.Clear(); THENs.Clear(); WHENs.Clear(); ELSE = null; }
                    }
                }
            }
            Parts = AtePortion;
            return AtePortion;
        }

        /// <summary>
        /// Collects fields from each WHEN condition and from each THEN result and the ELSE that is
        /// itself a pattern eater, in the order condition i, result i, then ELSE. Literal operands
        /// add nothing.
        /// </summary>
        public List<TABLEFIELDSPECIFIER> FieldsInvolved
        {
            get
            {
                List<TABLEFIELDSPECIFIER> l = new List<TABLEFIELDSPECIFIER>();
                for (int i = 0; i < WHENs.Count; i++)
                {
                    if (WHENs[i] != null)
                    {
                        l.AddRange(((ISQLPatternEater)WHENs[i]).FieldsInvolved);
                    }

                    if (THENs[i] is ISQLPatternEater)
                    {
                        l.AddRange(((ISQLPatternEater)(THENs[i] as ISQLPatternEater)).FieldsInvolved);
                    }
                }
                if (ELSE is ISQLPatternEater)
                {
                    l.AddRange((((ELSE as ISQLPatternEater)).FieldsInvolved));
                }
                return l;
            }
            set { throw new NotSupportedException(); }
        }

        public override string ToString()
        {
            // Renders without renaming by passing a null renamer.
            return this.ToString(null);
        }

        /// <summary>
        /// Passes the renamer down to each condition and, through Utilities.GetCorrectToString, to
        /// each result. For one clause and no ELSE the output is "CASE\r\nWHEN a THEN\r\n
        /// 1\r\nEND". The ELSE part is written only when ELSE is set.
        /// </summary>
        public string ToString(Renamer renamer)
        {
            string t = "CASE";

            for (int i = 0; i < WHENs.Count; i++)
            {
                t += "\r\nWHEN " + WHENs[i].ToString(renamer) + " THEN\r\n       " + Utilities.GetCorrectToString(THENs[i], renamer);
            }
            if (ELSE != null)
            {
                t += "\r\nELSE\r\n      " + Utilities.GetCorrectToString(ELSE, renamer);
            }
            t += "\r\nEND";
            return t;
        }
        public string Alias { get; set; }
    }
}

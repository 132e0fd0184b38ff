/*
 * Turns a flat list of lexed SQL tokens into pattern objects and sorts them into per-clause lists.
 * Parse first merges table-qualified field references, then runs a fixed sequence of Refine
 * passes; each pass replaces runs of items with instances of one pattern type until that type
 * matches nothing more. Function-like patterns are retried as a group until the list stops
 * shrinking, because one pattern can become part of another. ORDER BY items are refined on their
 * own; then whitespace, SELECT-list aliases and commas are stripped, and disallowed leftovers
 * raise an exception. The remaining pattern objects are appended to the clause list named by the
 * keyword before them.
 */
namespace SQL_Planner
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using SQL_Planner.Interfaces;
    using SQL_Planner.SQL_Patterns._0Arg_Functions;
    using SQL_Planner.SQL_Patterns._1Arg_Functions;
    using SQL_Planner.SQL_Patterns._2Arg_Functions;
    using SQL_Planner.SQL_Patterns;
    using Evdavia.UNISQL.SQL_Patterns.SELECTPatterns;
    using SQL_Planner.SQL_Patterns.DatabasePatterns;
    using Evdavia.UNISQL.SQL_Patterns.DatabasePatterns;
    using SQL_Planner.SQL_Token_Types.Literals;
    using System.Reflection;
    using SQL_Planner.SQL_Token_Types.Unknown;
    using SQL_Planner.SQL_Token_Types.Keywords;
    using Evdavia.UNISQL.Interfaces;
    using Evdavia.UNISQL.SQL_Patterns.ComplexPatterns;
    using Evdavia.UNISQL.SQL_Patterns._3ArgFunctions;

    /// <summary>
    /// Parse appends to the six clause lists and never clears them, so a second Parse call on the
    /// same instance adds to the earlier results.
    /// </summary>
    internal class PatternParser
    {
        // Patterns Collections
        public List<ISQLPatternEater> SELECT { get; set; }
        public List<ISQLPatternEater> FROM { get; set; }
        public List<ISQLPatternEater> WHERE { get; set; }
        public List<ISQLPatternEater> GROUPBY { get; set; }
        public List<ISQLPatternEater> HAVING { get; set; }
        public List<ISQLPatternEater> ORDERBY { get; set; }
        /// <summary>
        /// Read only to build validation error text, starting from the offset recorded in a token's
        /// eat result.
        /// </summary>
        private string _originalSQLQuery;

        public PatternParser(string originalSQLQuery)
        {
            _originalSQLQuery = originalSQLQuery;
            // Initialize Statement Collection
            this.SELECT = new List<ISQLPatternEater>();
            this.FROM = new List<ISQLPatternEater>();
            this.WHERE = new List<ISQLPatternEater>();
            GROUPBY = new List<ISQLPatternEater>();
            HAVING = new List<ISQLPatternEater>();
            ORDERBY = new List<ISQLPatternEater>();
        }

        /// <summary>
        /// Rewrites the list with one pattern type until nothing more matches. Each pass walks the
        /// items left to right and asks a fresh pattern instance, through reflection, to match at
        /// each position; a match takes the place of the items it consumed. If a pass matched
        /// anything, its output becomes the next pass's input, so a pattern built in one pass can
        /// be swallowed by another in the next. The first pass without a match returns its
        /// unchanged copy.
        /// </summary>
        private List<object> Refine(List<object> listToRefine, Type typeToRefine)
        {
            List<object> listReturned = new List<object>();

            while (true)
            {
                int i = 0;
                bool foundMatch = false;
                do
                {
                    // Activator.CreateInstance(Type) needs a public parameterless constructor, and
                    // a new instance is needed at every position because a matching one is
                    // inserted into the output as the combined item.
                    object objPattern = Activator.CreateInstance(typeToRefine);
                    object objNeighbor = null;

                    if (i > 0)
                    {
                        objNeighbor = listToRefine[i - 1];
                    }

                    // The neighbor is the previous item of the input list, or null at index 0.
                    // Only a non-empty return counts as a match; how far to advance is read
                    // separately from ConsumedParts.
                    if ((typeToRefine.InvokeMember("TryEatMixed", BindingFlags.InvokeMethod, null, objPattern, new object[] { listToRefine, objNeighbor, i }) as List<object>).Count > 0)
                    {
                        if (listReturned.Count == 0)
                        {
                            for (int subPtr = 0; subPtr < i; subPtr++)
                            {
                                listReturned.Add(listToRefine[subPtr]);
                            }
                        }

                        foundMatch = true;
                        listReturned.Add(objPattern);


                        List<object> consumedParts = typeToRefine.InvokeMember("ConsumedParts", BindingFlags.GetProperty, null, objPattern, null) as List<object>;
                        // Example: a match at i = 2 that consumed three items moves i to 5, so
                        // items 2 to 4 are represented only by the single pattern object.
                        i += consumedParts.Count;
                    }
                    else
                    {
                        // Unmatched items are copied in order, so listReturned always mirrors the
                        // input up to i.
                        listReturned.Add(listToRefine[i]);
                        i++;
                    }
                }
                while (i < listToRefine.Count);

                // No match in this pass means listReturned equals the input item for item, so it
                // is the final result.
                if (!foundMatch)
                {
                    break;
                }

                // The copy becomes the next pass's input, and listReturned is emptied so it can
                // collect that pass.
                listToRefine = Utilities.CopyList<object>(listReturned, 0);
                listReturned.Clear();
            }

            return listReturned;
        }

        /// <summary>
        /// Results go into the clause lists rather than a return value; a malformed query surfaces
        /// as an Exception from the validation step.
        /// </summary>
        public void Parse(List<ISQLEater> sqlParts)
        {
            List<object> pharsedSQL = new List<object>();
            int ptr = 0;
            // Eating from left to right
            // Replacing/refine Table.Field
            do
            {
                // Same left-to-right walk as Refine, but through the direct TryEatTableField call
                // on the raw token list.
                TABLEFIELDSPECIFIER tfs = new TABLEFIELDSPECIFIER();
                PatternEatResult pattenEatResult = tfs.TryEatTableField(sqlParts, ptr);
                if (pattenEatResult.AteSomething)
                {
                    if (pharsedSQL.Count == 0)
                    {
                        for (int subPtr = 0; subPtr < ptr; subPtr++)
                        {
                            pharsedSQL.Add(sqlParts[subPtr]);
                        }
                    }

                    pharsedSQL.Add(tfs);
                    // ptr skips every token the match consumed, so they appear in the output only
                    // through tfs.
                    ptr += pattenEatResult.AtePortion.Count;
                }
                else
                {
                    // Tokens that start no table-field reference are copied unchanged.
                    pharsedSQL.Add(sqlParts[ptr]);
                    ptr++;
                }
            }
            while (ptr < sqlParts.Count);

            // Select syntax, assure the order of the refining phrases
            // e.g. TOP N appears at the begining
            // e.g. DIStINCT appears after SELECT and after Ende SELECT and before the rest keywords
            // ALLTABLEFIELDS e.g. T.* pattern
            // ALLField
            pharsedSQL = Refine(pharsedSQL, typeof(TOP_N));
            // Each Refine call reaches its own fixed point before the next type is tried, so the
            // order of these calls decides which pattern gets first claim on shared tokens.
            pharsedSQL = Refine(pharsedSQL, typeof(DISTINCT));
            pharsedSQL = Refine(pharsedSQL, typeof(ALLFIELDS));
            pharsedSQL = Refine(pharsedSQL, typeof(ALLTABLEFIELDS));
            pharsedSQL = Refine(pharsedSQL, typeof(CommaSeparatedValueList));

            // Pattern Functions
            int pharsedSQLCount;
            // These types repeat as a round because each may need another's output as an operand,
            // such as a function taking an expression or a condition inside a container.
            do
            {
                // The stop test looks only at the item count: a round that only swapped items one
                // for one also ends the loop.
                pharsedSQLCount = pharsedSQL.Count;
                pharsedSQL = Refine(pharsedSQL, typeof(MathExpression));
                pharsedSQL = Refine(pharsedSQL, typeof(CONDITION));
                pharsedSQL = Refine(pharsedSQL, typeof(CONDITIONCONTAINER));
                pharsedSQL = Refine(pharsedSQL, typeof(_0ArgFunction));
                pharsedSQL = Refine(pharsedSQL, typeof(_1ArgFunction));
                pharsedSQL = Refine(pharsedSQL, typeof(_2ArgFunction));
                pharsedSQL = Refine(pharsedSQL, typeof(_3ArgFunction));
                pharsedSQL = Refine(pharsedSQL, typeof(CASEStatement));
            } while (pharsedSQL.Count != pharsedSQLCount);

            // Table joints, including First table (Mostly after Pattern Functions)
            pharsedSQL = Refine(pharsedSQL, typeof(FIRSTTABLE));
            // Join patterns run after the function round, so they see the already-refined
            // expression and condition items.
            pharsedSQL = Refine(pharsedSQL, typeof(INNERJOIN));
            pharsedSQL = Refine(pharsedSQL, typeof(LEFTJOIN));
            pharsedSQL = Refine(pharsedSQL, typeof(RIGHTJOIN));

            // Runs after functions and joins, so only literals those patterns did not consume are
            // left for these types.
            pharsedSQL = Refine(pharsedSQL, typeof(StringLiteralField));
            pharsedSQL = Refine(pharsedSQL, typeof(NumberLiteralField));

            // ORDERBY Special Treatment
            // -- Split the whole
            List<object> pharsedSQL_Head = new List<object>();
            List<object> pharsedSQL_OrderBy = new List<object>();
            // The pointer starts at the head list and switches once, at the first ORDER item,
            // never back; that item and everything after it land in the ORDER BY part.
            List<object> pharsedSQLPtr = pharsedSQL_Head;
            foreach (var item in pharsedSQL)
            {
                if (item.GetType() == typeof(ORDER))
                {
                    // Redirect to ORDER BY
                    pharsedSQLPtr = pharsedSQL_OrderBy;
                }

                pharsedSQLPtr.Add(item);
            }

            // With no ORDER item the list is left exactly as it was.
            if (pharsedSQL_OrderBy.Count > 0)
            {
                // ORDERBYItem is applied only to the tail, so items earlier in the query never
                // become order items. Head and tail are then rejoined in their original order.
                pharsedSQL_OrderBy = Refine(pharsedSQL_OrderBy, typeof(ORDERBYItem));

                pharsedSQL.Clear();
                pharsedSQL.AddRange(pharsedSQL_Head);
                pharsedSQL.AddRange(pharsedSQL_OrderBy);
            }

            // Switching to remove all white space sequences
            List<object> pharsedSQL_FinalResult = new List<object>();
            foreach (var item in pharsedSQL)
            {
                // Exact type comparison, so only WhiteSpaceSequence itself is dropped. With
                // whitespace gone, an alias sits directly after its field in the checks below.
                if (item.GetType() != typeof(WhiteSpaceSequence))
                {
                    pharsedSQL_FinalResult.Add(item);
                }
            }
            pharsedSQL = pharsedSQL_FinalResult;

#region White space with alias
            // Handle case for fields without "AS":
            // e.g. SELECT T.Field FIELD1, T1.Field1 FIELD2 <= FIELD1, FIELD2 becomes field alias respectively
            bool followingSelect = false;
            // The two flags mark the window from the first SELECT to the first FROM after it.
            // followingFrom is never reset, so a later SELECT does not reopen the window.
            bool followingFrom = false;

            List<object> pharsedSQL_WhiteSpaceAlias = new List<object>();
            for (int i = 0; i < pharsedSQL.Count; i++)
            {
                var item = pharsedSQL[i];
                if (item is SELECT)
                {
                    followingSelect = true;
                    pharsedSQL_WhiteSpaceAlias.Add(item);
                    continue;
                }

                // Outside the window every item passes through unchanged.
                if (!followingSelect || followingFrom)
                {
                    pharsedSQL_WhiteSpaceAlias.Add(item);
                    continue;
                }

                if (item is FROM)
                {
                    followingFrom = true;
                    pharsedSQL_WhiteSpaceAlias.Add(item);
                    continue;
                }

                // Only operands and literal select fields can carry an alias; anything else in the
                // select list is copied as is.
                if (!(item is IOperand || item is ILiteralSELECTField))
                {
                    pharsedSQL_WhiteSpaceAlias.Add(item);
                    continue;
                }

                // IPatternEater item
                pharsedSQL_WhiteSpaceAlias.Add(item);

                // has white space alias or as alias
                if (i + 2 < pharsedSQL.Count - 1)
                {
                    // Bare alias: SELECT A B FROM T gives items 0 to 4 (SELECT, A, B, FROM, T). At
                    // i = 1 the guard holds (3 < 4), B sits between A and FROM, and A gets Alias
                    // "B".
                    if ((pharsedSQL[i + 1] is ILiteralSELECTField || pharsedSQL[i + 1] is UNKOWNWord) &&
                        (pharsedSQL[i + 2] is Comma || pharsedSQL[i + 2] is FROM))
                    {
                        if (item is IOperand)
                        {
                            (item as IOperand).Alias = pharsedSQL[i + 1].ToString();
                        }
                        if (item is ILiteralSELECTField)
                        {
                            (item as ILiteralSELECTField).Alias = pharsedSQL[i + 1].ToString();
                        }

                        // Skips the alias item so it is not copied into the output.
                        i++;
                    }
                }

                // AS alias: for SELECT A AS B, C the items after A are AS, B, Comma, so A gets
                // Alias "B". This check uses i as possibly already advanced by the bare-alias
                // step.
                if (i + 3 < pharsedSQL.Count - 1 &&
                    pharsedSQL[i + 1] is AS && 
                    (pharsedSQL[i + 2] is ILiteralSELECTField || pharsedSQL[i + 2] is UNKOWNWord) &&
                    (pharsedSQL[i + 3] is Comma || pharsedSQL[i + 3] is FROM))
                {
                    if (item is IOperand)
                    {
                        (item as IOperand).Alias = pharsedSQL[i + 2].ToString();
                    }
                    if (item is ILiteralSELECTField)
                    {
                        (item as ILiteralSELECTField).Alias = pharsedSQL[i + 2].ToString();
                    }

                    // Drops AS and the alias name from the output.
                    i += 2;
                }
            }
            pharsedSQL = pharsedSQL_WhiteSpaceAlias;
#endregion
            // Commas can only be removed after alias detection, because that step uses Comma as
            // the end marker of an aliased field.
            List<object> pharsedSQL_CommaPreGround = new List<object>();
            foreach (var item in pharsedSQL)
            {
                if (item.GetType() == typeof(Comma))
                {
                    continue;
                }
                pharsedSQL_CommaPreGround.Add(item);
            }
            pharsedSQL = pharsedSQL_CommaPreGround;

            int roundBracketLeft = 0;
            int roundBracketRight = 0;

            bool followingWhereField = false;
            foreach (var thing in pharsedSQL)
            {
                if (thing.GetType() == typeof(SELECT))
                {
                    followingWhereField = false;
                }
                if (thing.GetType() == typeof(FROM))
                {
                    followingWhereField = true;
                }
                if (thing.GetType() == typeof(WHERE))
                {
                    followingWhereField = false;
                }
                if (thing.GetType() == typeof(GROUP))
                {
                    followingWhereField = false;
                }
                if (thing.GetType() == typeof(BY))
                {
                    followingWhereField = false;
                }
                if (thing.GetType() == typeof(HAVING))
                {
                    followingWhereField = false;
                }
                if (thing.GetType() == typeof(ORDER))
                {
                    followingWhereField = false;
                }

                if (followingWhereField)
                {
                    continue;
                }

                if (thing.GetType() == typeof(OpenRoundBracket))
                {
                    roundBracketLeft++;
                }

                if (thing.GetType() == typeof(CloseRoundBracket))
                {
                    roundBracketRight++;
                }
            }

            // Validation
            foreach (var thing in pharsedSQL)
            {
                // Allowed leftovers are clause keywords, round brackets, pattern objects, and
                // single-quoted string or number literal tokens; anything else aborts the parse.
                if (
                    thing.GetType() != typeof(SELECT) &&
                    thing.GetType() != typeof(FROM) &&
                    thing.GetType() != typeof(WHERE) &&
                    thing.GetType() != typeof(GROUP) &&
                    thing.GetType() != typeof(BY) &&
                    thing.GetType() != typeof(HAVING) &&
                    thing.GetType() != typeof(ORDER) &&
                    thing.GetType() != typeof(OpenRoundBracket) &&
                    thing.GetType() != typeof(CloseRoundBracket) &&
                    !(thing is ISQLPatternEater))
                {
                    if (thing is ISQLEater)
                    {
                        if (thing.GetType() != typeof(SingleQuoteStringLiteral) &&
                            thing.GetType() != typeof(NumberLiteral))
                        {
                            // Example: for a leftover token eaten at offset 20, the message
                            // carries the original query from character 20 onward.
                            throw new Exception("Invalid sql query near " + _originalSQLQuery.Substring((thing as ISQLEater).AteResult.OriginalBeforeEatPtr));
                        }
                    }
                    else
                    {
                        // Non-token objects have no eat offset, so their own ToString text is
                        // reported instead.
                        throw new Exception("Invalid sql query " + (thing.ToString()));

                    }
                }
            }

            // Map to final SQL statements

            List<ISQLPatternEater> currentGroup = null;
            // currentGroup follows the latest clause keyword. Only pattern objects are added, so
            // keywords, brackets and bare literals never reach the clause lists.
            for (int i = 0; i < pharsedSQL.Count; i++)
            {
                var thing = pharsedSQL[i];
                if (thing is ISQLEater)
                {
                    if (thing.GetType() == typeof(SELECT))
                    {
                        currentGroup = this.SELECT;
                    }
                    if (thing.GetType() == typeof(FROM))
                    {
                        currentGroup = this.FROM;
                    }
                    if (thing.GetType() == typeof(WHERE))
                    {
                        currentGroup = this.WHERE;
                    }
                    // GROUP and ORDER switch the group only when BY comes next; otherwise the
                    // previous group stays active.
                    if (thing.GetType() == typeof(GROUP))
                    {
                        bool followedByBy = false;
                        // Bounds check, so a GROUP or ORDER as the last item simply does not
                        // switch.
                        if (i + 1 < pharsedSQL.Count)
                        {
                            if (pharsedSQL[i + 1].GetType() == typeof(BY))
                            {
                                followedByBy = true;
                            }
                        }

                        if (followedByBy)
                        {
                            currentGroup = GROUPBY;
                        }
                    }
                    if (thing.GetType() == typeof(HAVING))
                    {
                        currentGroup = HAVING;
                    }
                    if (thing.GetType() == typeof(ORDER))
                    {
                        bool followedByBy = false;
                        if (i + 1 < pharsedSQL.Count)
                        {
                            if (pharsedSQL[i + 1].GetType() == typeof(BY))
                            {
                                followedByBy = true;
                            }
                        }

                        if (followedByBy)
                        {
                            currentGroup = ORDERBY;
                        }
                    }
                }

                // Pattern objects before the first clause keyword are dropped, because
                // currentGroup is still null.
                if (currentGroup != null)
                {
                    if (thing is ISQLPatternEater)
                    {
                        currentGroup.Add(thing as ISQLPatternEater);
                    }
                }
            }
        }
    }
}

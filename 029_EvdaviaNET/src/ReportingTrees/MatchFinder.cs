/*
 * Scans one worksheet column between two rows through late-bound calls to the worksheet's Cells,
 * Range and Value members, and returns each cell text that is accepted by the rule of a report
 * tree entity or of any entity below it. An optional filter column, named by an address in
 * ReportTreeInfo, narrows matches to rows whose filter cell equals the entity's SimpleFilterValue.
 * Extra columns can be read for the same rows, giving a second list aligned row for row with the
 * returned values. The two shorter overloads call the full one with no extra columns and drop that
 * second list.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Evdavia.NET.ReportTreeInterfaces;
using Evdavia.XLBI;

namespace Evdavia.NET.ReportingTrees
{
    public class MatchFinder
    {

        /// <summary>
        /// A SimpleFilterValue equal to this text turns off the filter-column check for that
        /// entity, just as an empty one does.
        /// </summary>
        const string COMPANY_ANY = "@ANY";
        /// This function finds the matches matching a match rule.
        public static List<string> FindWorksheetMatches(Object workSheet, 
                                                        int columnToSearch, 
                                                        Int64 startRow, 
                                                        Int64 endRow, 
                                                        ReportTreeEntity startingFromTreeBranch,
                                                        ReportTreeInfo reportTreeInfo)
        {
            List<string[]> dumpData = new List<string[]>();
            // Rolls up by default, so the branch and all its descendants are tested.
            return FindWorksheetMatches(workSheet, 
                                        columnToSearch, 
                                        startRow, 
                                        endRow, 
                                        startingFromTreeBranch, 
                                        new int[] { }, 
                                        out dumpData, 
                                        false,
                                        reportTreeInfo);
        }

        /// This function finds the matches matching a match rule.
        public static List<string> FindWorksheetMatches(Object workSheet,
                                                        int columnToSearch,
                                                        Int64 startRow,
                                                        Int64 endRow,
                                                        ReportTreeEntity startingFromTreeBranch,
                                                        bool norollup,
                                                        ReportTreeInfo reportTreeInfo)
        {

            List<string[]> dumpData = new List<string[]>();
            // Same as above, but lets the caller limit the test to the branch's own rule.
            return FindWorksheetMatches(workSheet, columnToSearch, startRow, endRow, startingFromTreeBranch, new int[] { },
                                        out dumpData, norollup, reportTreeInfo);
        }

        /// This function finds the matches matching a match rule.
        public static List<string> FindWorksheetMatches(Object workSheet, 
                                                        int columnToSearch, 
                                                        Int64 startRow, 
                                                        Int64 endRow, 
                                                        ReportTreeEntity startingFromTreeBranch,
                                                        int[] otherDisplayColumns, 
                                                        out List<string[]> otherDisplayColumnsValues,
                                                        bool norollup,
                                                        ReportTreeInfo reportTreeInfo)
        {

            otherDisplayColumnsValues = new List<string[]>();
            List<string> foundValues = new List<string>();

            // Cells and Range are reached by name through reflection, so a worksheet object
            // lacking these members, or taking other arguments, throws at run time.
            object startCell = workSheet.GetType().InvokeMember("Cells",
                       System.Reflection.BindingFlags.GetProperty, null, workSheet, new Object[] { startRow, columnToSearch });

            object endCell = workSheet.GetType().InvokeMember("Cells",
                       System.Reflection.BindingFlags.GetProperty, null, workSheet, new Object[] { endRow, columnToSearch });
            
            object theSelectedRange = workSheet.GetType().InvokeMember("Range",
                       System.Reflection.BindingFlags.GetProperty, null, workSheet, new Object[] { startCell, endCell });

            // For a multi-cell range Value is a 2-D array; when startRow equals endRow it is a
            // lone value, which ToCellArray later wraps.
            object aRange1 = theSelectedRange.GetType().InvokeMember("Value",
                       System.Reflection.BindingFlags.GetProperty, null, theSelectedRange, null);


            object cellFilterRange = null;

            if (!string.IsNullOrEmpty(reportTreeInfo.ColumnToSimpleFilterForValue))
            {

                // The filter setting is a cell address and only its column is used; its values are
                // read over the same rows as the searched column so that row indexes line up.
                object filterStartCell = workSheet.GetType().InvokeMember("Range",
                      System.Reflection.BindingFlags.GetProperty, null, workSheet, new Object[] { reportTreeInfo.ColumnToSimpleFilterForValue});

                int columnOfFilter = (int)filterStartCell.GetType().InvokeMember("Column",
                       System.Reflection.BindingFlags.GetProperty, null, filterStartCell, null);

                object filterStartCell2 = workSheet.GetType().InvokeMember("Cells",
                           System.Reflection.BindingFlags.GetProperty, null, workSheet, new Object[] { startRow, columnOfFilter });

                object filterEndCell = workSheet.GetType().InvokeMember("Cells",
                           System.Reflection.BindingFlags.GetProperty, null, workSheet, new Object[] { endRow, columnOfFilter });

                object filterSelectedRange = workSheet.GetType().InvokeMember("Range",
                           System.Reflection.BindingFlags.GetProperty, null, workSheet, new Object[] { filterStartCell2, filterEndCell });

                cellFilterRange = filterSelectedRange.GetType().InvokeMember("Value",
                           System.Reflection.BindingFlags.GetProperty, null, filterSelectedRange, null);


            }

            // Holds one value array per requested extra column, in the caller's order; each spans
            // the same rows as the searched column.
            List<Array> otherColumnRanges = new List<Array>();
            foreach (int otherDisplayColumn in otherDisplayColumns)
            {

                object otherStartCell = workSheet.GetType().InvokeMember("Cells",
                           System.Reflection.BindingFlags.GetProperty, null, workSheet, new Object[] { startRow, otherDisplayColumn });

                object otherEndCell = workSheet.GetType().InvokeMember("Cells",
                           System.Reflection.BindingFlags.GetProperty, null, workSheet, new Object[] { endRow, otherDisplayColumn });

                object otherTheSelectedRange = workSheet.GetType().InvokeMember("Range",
                           System.Reflection.BindingFlags.GetProperty, null, workSheet, new Object[] { otherStartCell, otherEndCell });


                object otherRange = otherTheSelectedRange.GetType().InvokeMember("Value",
                           System.Reflection.BindingFlags.GetProperty, null, otherTheSelectedRange, null);

                otherColumnRanges.Add(ToCellArray(otherRange));
            }

            // The row index starts at the array's lower bound, so with the 1-based arrays a range
            // value gives, index 1 is worksheet row startRow; for startRow 5 and endRow 7, i runs
            // from 1 to 3.
            Array aRange = ToCellArray(aRange1);
            // Values are stored in a 2-dimensional array in the following diagram. 

            /*
             * values   value[LowerBound(1), LowerBound(2)]  ... value[LowerBound(1), UpperBound(2)]
             *          ...                                                         ...
             *          value[UpperBound(1), LowerBound(2)]  ... value[UpperBound(1), UpperBound(2)]
             */

            for (Int64 i = aRange.GetLowerBound(0); i <= aRange.GetUpperBound(0); i++)
            {

                object valObj = aRange.GetValue(i, 1); // we know we should only look in the first column

                // Empty cells come back null and are skipped, so they appear in neither output
                // list.
                if (valObj != null)
                {

                    String s = valObj.ToString();

                    // Check this against the rule

                    List<IMatchRule> rulesToCheck = new List<IMatchRule>();
                    List<ReportTreeEntity> reportEntitiesToCheck = new List<ReportTreeEntity>();
                    // With norollup only the branch's own rule is tested; otherwise the branch and
                    // every descendant, in the depth-first order built by
                    // GetAllReportingTreeEntities, are tried until one accepts the value.
                    if (norollup)
                    {
                        rulesToCheck.Add(startingFromTreeBranch.MatchRule);
                        reportEntitiesToCheck.Add(startingFromTreeBranch);
                    }
                    else
                    {
                        rulesToCheck = startingFromTreeBranch.AllMatchRules;
                        reportEntitiesToCheck = GetAllReportingTreeEntities(startingFromTreeBranch, 0);
                    }


                    // An entity without a rule cannot set this to true, and because any true
                    // result ends the loop, the value is still false when such an entity is
                    // reached.
                    bool theMatch = false;
                    foreach (ReportTreeEntity rte in reportEntitiesToCheck)
                    {
                        if (rte.MatchRule != null)
                        {
                            theMatch = rte.MatchRule.IsMatch(s);
                        }

                        //check the company code too, if needed.
                        if (!string.IsNullOrEmpty(reportTreeInfo.ColumnToSimpleFilterForValue))
                        {
                            // Read at row i for each entity; a null filter cell leaves the rule
                            // result as it is.
                            object valfilterObj = ToCellArray(cellFilterRange).GetValue(i, 1);

                            if (valfilterObj != null)
                            {
                                string filterString = valfilterObj.ToString();
                                // The filter can only veto: an entity with an empty or "@ANY"
                                // filter value accepts any filter cell, and otherwise the two
                                // texts must be exactly equal, including case.
                                if (!string.IsNullOrEmpty(rte.SimpleFilterValue)
                                    && (rte.SimpleFilterValue != COMPANY_ANY))
                                {
                                    if (filterString != rte.SimpleFilterValue)
                                    {
                                        theMatch = false;
                                    }

                                }
                            }
                        }
                        if (theMatch)
                        {
                            break;
                        }
                    }

                    // A value found on several rows is added once per row, and each match also
                    // adds one row of extra-column texts, so both lists keep the same length.
                    if (theMatch)
                    {
                        foundValues.Add(s);
                        List<string> otherColumnValuesList = new List<string>();
                        foreach (Array otherRange in otherColumnRanges)
                        {
                            object otherValObj = otherRange.GetValue(i, 1);
                            // Empty extra cells become empty strings, so each string array has one
                            // entry per extra column.
                            if (otherValObj == null) otherColumnValuesList.Add("");
                            else otherColumnValuesList.Add(otherValObj.ToString());
                        }
                        otherDisplayColumnsValues.Add(otherColumnValuesList.ToArray());
                    }

                }
            }
            return foundValues;
        }


        /// Returns a range value as a 2-D array based at 1, wrapping the scalar of a single cell.
        private static Array ToCellArray(object value)
        {
            // A range value that is already an array is returned as is, keeping its own bounds.
            Array values = value as Array;
            if (values != null) return values;
            // A lone value is placed at [1,1] of a one-by-one array with lower bounds of 1,
            // matching the indexes the caller reads.
            Array single = Array.CreateInstance(typeof(object), new int[] { 1, 1 }, new int[] { 1, 1 });
            single.SetValue(value, 1, 1);
            return single;
        }

        /// Function to get all the Reporting Tree entities
        private static List<ReportTreeEntity> GetAllReportingTreeEntities(ReportTreeEntity startingFrom, int level)
        {
            // Builds a pre-order list: the entity itself, then each child's subtree in collection
            // order; the loop casts each child to ReportTreeEntity as it reads it.
            List<ReportTreeEntity> foundEntities = new List<ReportTreeEntity>();
            foundEntities.Add(startingFrom);
            // A node whose Children is null ends the recursion.
            if (startingFrom.Children != null)
            {
                foreach (ReportTreeEntity childNode in startingFrom.Children)
                {
                    foundEntities.AddRange(GetAllReportingTreeEntities(childNode, level + 2));
                }
            }
            return foundEntities;
        }

    }
}

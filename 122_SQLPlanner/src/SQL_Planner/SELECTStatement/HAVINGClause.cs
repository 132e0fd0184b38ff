/*
 * Holds the parts of a HAVING clause and offers three views of them. FieldsInvolved collects the
 * distinct fields named in top-level conditions, whether they appear directly or as the argument
 * of an AGGREGATE. ToString concatenates the parts' own text after " HAVING ".
 * GetAggregateFunctions walks conditions and nested condition containers to any depth and returns
 * every one-argument function used as a condition side.
 */
using System;
using System.Collections.Generic;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns;
using SQL_Planner.SQL_Patterns.AGGREGATEPatterns;
using SQL_Planner.SQL_Patterns.DatabasePatterns;

namespace SQL_Planner.SELECTStatement
{
    public class HAVINGClause
    {
        /// <summary>
        /// Stored as passed in, not copied.
        /// </summary>
        private List<ISQLPatternEater> _HAVINGparts;

        public HAVINGClause(List<ISQLPatternEater> HAVINGParts)
        {
            _HAVINGparts = HAVINGParts;
        }

        /// <summary>
        /// returns a list of HAVING fields that are involved in the "having conditions"
        /// </summary>
        public List<TABLEFIELDSPECIFIER> FieldsInvolved
        {
            get
            {
                List<TABLEFIELDSPECIFIER> fieldsInvolved =
                    new List<TABLEFIELDSPECIFIER>();

                foreach (ISQLPatternEater condition in _HAVINGparts)
                {
                    // Only parts that are CONDITION objects are examined. Fields inside a
                    // CONDITIONCONTAINER are not collected by this property.
                    CONDITION haveCondition = condition as CONDITION;
                    if (haveCondition == null) continue;
                    foreach (object conditionSide in new object[] { haveCondition.LHS, 
                                                                    haveCondition.RHS })
                    {
                        TABLEFIELDSPECIFIER tfs = null;
                        // The checks compare exact types, so a side counts only when it is a
                        // TABLEFIELDSPECIFIER, or an AGGREGATE whose argument is one. Literals and
                        // other expressions add nothing.
                        if (conditionSide.GetType() == typeof(TABLEFIELDSPECIFIER))
                            tfs = (TABLEFIELDSPECIFIER)conditionSide;

                        if (conditionSide.GetType() == typeof(AGGREGATE))
                        {
                            AGGREGATE aggr = (AGGREGATE)conditionSide;
                            if (aggr.Argument.GetType() == typeof(TABLEFIELDSPECIFIER))
                                tfs = (TABLEFIELDSPECIFIER)aggr.Argument;
                        }

                        if (tfs != null)
                        {
                            bool alreadyExists = false;
                            // Duplicates are matched on table and field name, ignoring case, so
                            // the first occurrence of a field is the one returned.
                            foreach (TABLEFIELDSPECIFIER tfsExists in fieldsInvolved)
                            {
                                if (tfsExists.TableName.ToUpper() == tfs.TableName.ToUpper() &&
                                    tfsExists.FieldName.ToUpper() == tfs.FieldName.ToUpper())
                                    alreadyExists = true;
                            }
                            if (!alreadyExists) fieldsInvolved.Add(tfs);
                        }
                    }
                }

                return fieldsInvolved;
            }
        }

        public override string ToString()
        {
            return this.ToString(null);
        }

        public string ToString(Utilities.Renamer renamer)
        {
            string s = "";

            // No separator is inserted between parts. Spacing and any connectors in the output
            // come only from each part's own text.
            foreach (object p in _HAVINGparts)
            {
                s += Utilities.GetCorrectToString(p, renamer);
            }

            // With no parts the result is empty rather than a bare HAVING keyword.
            if (s != "") { s = " HAVING " + s; }
            return s;
        }

        /// <summary>
        /// Finds all AggregateFunctions inside the having clause
        /// </summary>
        /// <returns>List of AggregateFunction appearing inside the having clause</returns>
        public List<SQL_Patterns._1Arg_Functions._1ArgFunction> GetAggregateFunctions()
        {
            List<SQL_Patterns._1Arg_Functions._1ArgFunction> aggregates =
                new List<SQL_Patterns._1Arg_Functions._1ArgFunction>();

            //! -> Broken down to find the aggregate function in condition
            //! -> This is to support "HAVING x > avg(x) or x < min(x)"
            foreach (object condition in _HAVINGparts)
            {
                // Exact type checks are used here too. A CONDITION contributes its LHS and RHS, in
                // that order, when each is exactly a _1ArgFunction. A CONDITIONCONTAINER is
                // searched recursively. Parts of any other type are ignored.
                if (condition.GetType() == typeof(CONDITION))
                {
                    CONDITION conditionInHaving = condition as CONDITION;
                    if (conditionInHaving.LHS.GetType() == typeof(SQL_Patterns._1Arg_Functions._1ArgFunction))
                    {
                        aggregates.Add(conditionInHaving.LHS as
                            SQL_Patterns._1Arg_Functions._1ArgFunction);
                    }
                    if (conditionInHaving.RHS.GetType() == typeof(SQL_Patterns._1Arg_Functions._1ArgFunction))
                    {
                        aggregates.Add(conditionInHaving.RHS as
                            SQL_Patterns._1Arg_Functions._1ArgFunction);
                    }
                }
                else if (condition.GetType() == typeof(CONDITIONCONTAINER))
                {
                    // Functions found in a nested group are added in place, so the result follows
                    // the order in which the parts appear.
                    List<SQL_Patterns._1Arg_Functions._1ArgFunction>
                        nestedConditionAggregates = GetNestedConditionAggregateFunctions(
                            condition as CONDITIONCONTAINER);

                    aggregates.AddRange(nestedConditionAggregates);
                }
            }

            return aggregates;
        }

        /// <summary>
        /// Applies the same rules as the top-level loop to a container's Parts, recursing for every
        /// inner container. Nothing is deduplicated: a function appearing in two conditions is
        /// returned twice.
        /// </summary>
        private List<SQL_Patterns._1Arg_Functions._1ArgFunction>
            GetNestedConditionAggregateFunctions(CONDITIONCONTAINER nestedCondition)
        {
            List<SQL_Patterns._1Arg_Functions._1ArgFunction> aggregates =
                new List<SQL_Patterns._1Arg_Functions._1ArgFunction>();

            foreach (object condition in nestedCondition.Parts)
            {
                if (condition.GetType() == typeof(CONDITION))
                {
                    CONDITION conditionInHaving = condition as CONDITION;
                    if (conditionInHaving.LHS.GetType() == typeof(SQL_Patterns._1Arg_Functions._1ArgFunction))
                    {
                        aggregates.Add(conditionInHaving.LHS as
                            SQL_Patterns._1Arg_Functions._1ArgFunction);
                    }
                    if (conditionInHaving.RHS.GetType() == typeof(SQL_Patterns._1Arg_Functions._1ArgFunction))
                    {
                        aggregates.Add(conditionInHaving.RHS as
                            SQL_Patterns._1Arg_Functions._1ArgFunction);
                    }
                }
                else if (condition.GetType() == typeof(CONDITIONCONTAINER))
                {
                    List<SQL_Patterns._1Arg_Functions._1ArgFunction>
                        nestedConditionAggregates = GetNestedConditionAggregateFunctions(
                            condition as CONDITIONCONTAINER);

                    aggregates.AddRange(nestedConditionAggregates);
                }
            }

            return aggregates;
        }
    }
}

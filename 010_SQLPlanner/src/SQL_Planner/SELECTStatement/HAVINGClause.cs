/*
 * Renders the HAVING clause from its parsed parts and reports the table fields its conditions
 * compare, whether they appear directly or as the argument of an aggregate. Rendering goes through
 * Utilities.GetCorrectToString with an optional renamer, and an empty list gives an empty string.
 */
using System;
using System.Collections.Generic;
using static SQL_Planner.Utilities;
using SQL_Planner.Interfaces;

using SQL_Planner.SQL_Patterns;
using SQL_Planner.SQL_Patterns.AGGREGATEPatterns;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using SQL_Planner.SQL_Patterns.WHEREPatterns;

namespace SQL_Planner.SELECTStatement
{
    public class HAVINGClause
    {
        // Member Variables
        List<ISQLPatternEater> _HAVINGparts = null;

        // Constructors

        public HAVINGClause(List<ISQLPatternEater> HAVINGParts)
        {
            _HAVINGparts = HAVINGParts;
        }

        /// <summary>
        /// Every part that is a CONDITION has both its sides inspected; other parts are skipped. A
        /// side counts if it is a field, or an aggregate whose argument is a field. Other operands
        /// add nothing.
        /// Duplicates by case-insensitive table and field name are kept only once.
        /// </summary>
        public List<TABLEFIELDSPECIFIER> FieldsInvolved
        {
            get
            {
                List<TABLEFIELDSPECIFIER> retVal = new List<TABLEFIELDSPECIFIER>();
                List<object> operands = null;
                foreach (ISQLPatternEater patt in _HAVINGparts)
                {
                    CONDITION condition = patt as CONDITION;
                    if (condition == null) continue;
                    operands = new List<object>() { condition.LHS, condition.RHS };
                    foreach (object operand in operands)
                    {
                        TABLEFIELDSPECIFIER tbl = null;
                        // The exact-type tests mean subclasses of TABLEFIELDSPECIFIER or AGGREGATE
                        // are not counted. An aggregate over anything other than a plain field
                        // leaves tbl null, so it adds nothing.
                        if (operand.GetType() == typeof(TABLEFIELDSPECIFIER))
                        {
                            tbl = (TABLEFIELDSPECIFIER)operand;
                        }
                        if (operand.GetType() == typeof(AGGREGATE))
                        {
                            AGGREGATE aggregate = (AGGREGATE)operand;
                            if (aggregate.Argument.GetType() == typeof(TABLEFIELDSPECIFIER))
                            {
                                tbl = (TABLEFIELDSPECIFIER)aggregate.Argument;
                            }
                        }
                        if (tbl != null)
                        {
                            bool found = false;
                            // The scan does not stop at a match. That only costs time: the outcome
                            // is the same, and of two equal fields the first one is kept.
                            foreach (TABLEFIELDSPECIFIER addedTbl in retVal)
                            {
                                if ((addedTbl.TableName.ToUpper() == tbl.TableName.ToUpper()) &&
                                    (addedTbl.FieldName.ToUpper() == tbl.FieldName.ToUpper()))
                                {
                                    found = true;
                                }
                            }
                            if (!found)
                            {
                                retVal.Add(tbl);
                            }
                        }
                    }
                }
                return retVal;
            }
        }

        // Methods

        public override string ToString()
        {
            return ToString(null);
        }

        /// <summary>
        /// Parts are joined with no separator, unlike the comma-separated GROUP BY and ORDER BY
        /// lists, so any spacing or logical operator between conditions has to come from the parts'
        /// own text. A non-empty result starts with a space so it can follow earlier clause text.
        /// </summary>
        public string ToString(Renamer renamer)
        {
            string retVal = "";
            foreach (ISQLPatternEater pattern in _HAVINGparts)
            {
                retVal += Utilities.GetCorrectToString(pattern, renamer);
            }
            if (retVal != "")
            {
                retVal = " HAVING " + retVal;
            }
            return retVal;
        }
    }
}

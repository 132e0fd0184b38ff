/*
 * Wraps the WHERE part of a parsed SELECT. FieldsInvolved expects the whole condition to sit in
 * one CONDITIONCONTAINER at index 0, reads only that part, and returns its fields with
 * case-insensitive duplicates removed.
 */
using System;
using System.Collections.Generic;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using SQL_Planner.SQL_Patterns;

namespace SQL_Planner.SELECTStatement
{
    public class WHEREClause
    {
        private List<ISQLPatternEater> _WHEREparts;

        public WHEREClause(List<ISQLPatternEater> WHEREParts)
        {
            _WHEREparts = WHEREParts;
        }

        public List<ISQLPatternEater> Items
        {
            get { return _WHEREparts; }
        }

        /// <summary>
        /// returns a list of WHERE fields that are involved in all where conditions
        /// </summary>
        public List<TABLEFIELDSPECIFIER> FieldsInvolved
        {
            get
            {
                List<TABLEFIELDSPECIFIER> fieldsInvolved = new List<TABLEFIELDSPECIFIER>();

                // An empty WHERE gives an empty list.
                if (_WHEREparts.Count > 0)
                {

                    // If the first part is not a CONDITIONCONTAINER, the cast gives null and
                    // enumeration throws a NullReferenceException. Parts after index 0 are never
                    // read.
                    foreach (TABLEFIELDSPECIFIER t in (_WHEREparts[0] as CONDITIONCONTAINER).FieldsInvolved)
                    {
                        bool bFound = false;
                        foreach (TABLEFIELDSPECIFIER t2 in fieldsInvolved)
                        {
                            if (t2.TableName.ToUpper() == t.TableName.ToUpper() && t2.FieldName.ToUpper() == t.FieldName.ToUpper())
                            {
                                bFound = true;
                                break;
                            }
                        }
                        if (!bFound) { fieldsInvolved.Add(t); }
                    }
                }

                return fieldsInvolved;
            }
        }
    }
}

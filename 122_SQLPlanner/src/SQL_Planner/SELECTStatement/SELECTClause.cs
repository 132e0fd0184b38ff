/*
 * Holds the parts of a SELECT list and answers questions about them. TOP, DISTINCT and ALLFIELDS
 * each scan the list for the first part of exactly that type and return null when there is none.
 * FieldsInvolved merges the fields reported by every part, keeping one copy per table and field
 * name regardless of case. DistinctItems returns the parts in order with repeated plain field
 * references removed.
 */
using System;
using System.Collections.Generic;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using Evdavia.UNISQL.SQL_Patterns.SELECTPatterns;
using Evdavia.UNISQL.SQL_Patterns.DatabasePatterns;

namespace SQL_Planner.SELECTStatement
{
    public class SELECTClause
    {
        private List<ISQLPatternEater> _SELECTparts;

        /// <summary>
        /// The list is rescanned on every access, and only the first TOP_N is returned.
        /// </summary>
        public TOP_N TOP
        {
            get
            {
                for (int i = 0; i < _SELECTparts.Count; i++)
                {
                    if (_SELECTparts[i].GetType() == typeof(TOP_N))
                    {
                        return (TOP_N)_SELECTparts[i];
                    }
                }
                return null;
            }
        }

        public DISTINCT DISTINCT
        {
            get
            {
                for (int i = 0; i < _SELECTparts.Count; i++)
                {
                    if (_SELECTparts[i].GetType() == typeof(DISTINCT))
                    {
                        return (DISTINCT)_SELECTparts[i];
                    }
                }
                return null;
            }
        }

        public ALLFIELDS ALLFIELDS
        {
            get
            {
                for (int i = 0; i < _SELECTparts.Count; i++)
                {
                    if (_SELECTparts[i].GetType() == typeof(ALLFIELDS))
                    {
                        return _SELECTparts[i] as ALLFIELDS;
                    }
                }
                return null;
            }
        }

        public SELECTClause(List<ISQLPatternEater> SELECTParts)
        {
            // Items returns this same list instance, so edits to it change what every property
            // reports.
            _SELECTparts = SELECTParts;
        }

        public List<ISQLPatternEater> Items
        {
            get { return _SELECTparts; }
        }

        /// <summary>
        /// returns a list of SELECT fields that are involved
        /// </summary>
        public List<TABLEFIELDSPECIFIER> FieldsInvolved
        {
            get
            {
                List<TABLEFIELDSPECIFIER> fieldsInvolved = new List<TABLEFIELDSPECIFIER>();
                bool found = false;
                // Unlike the FROM and WHERE versions, every part is asked for its fields, whatever
                // its type.
                foreach (ISQLPatternEater p in Items)
                {
                    foreach (TABLEFIELDSPECIFIER t in p.FieldsInvolved)
                    {
                        found = false;
                        foreach (TABLEFIELDSPECIFIER t2 in fieldsInvolved)
                        {
                            if (t.TableName.ToUpper() == t2.TableName.ToUpper() && t.FieldName.ToUpper() == t2.FieldName.ToUpper())
                            {
                                found = true;
                                break;
                            }
                        }
                        if (!found) { fieldsInvolved.Add(t); }
                    }
                }
                return fieldsInvolved;
            }
        }

        /// <summary>
        /// Returns the select items, but removes any duplicate entries
        /// This ensures that the select clause does not repeat TableName.FieldName
        /// </summary>
        public List<ISQLPatternEater> DistinctItems
        {
            get
            {
                List<ISQLPatternEater> outItems = new List<ISQLPatternEater>();
                List<ISQLPatternEater> items = Items;

                for (int i = 0; i < items.Count; i++)
                {
                    ISQLPatternEater o = items[i];
                    // Anything that is not exactly a plain field reference is kept, even when it
                    // repeats.
                    if (items[i].GetType() != typeof(TABLEFIELDSPECIFIER))
                    {
                        outItems.Add(o);
                    }
                    else
                    {
                        TABLEFIELDSPECIFIER ti = (TABLEFIELDSPECIFIER)items[i];
                        bool found = false;
                        for (int j = 0; j < outItems.Count; j++)
                        {
                            if (outItems[j].GetType() == typeof(TABLEFIELDSPECIFIER))
                            {
                                TABLEFIELDSPECIFIER to = (TABLEFIELDSPECIFIER)outItems[j];
                                // Table and field names are uppercased and joined before
                                // comparing. For example, items T.a, COUNT(x), t.A give T.a and
                                // COUNT(x); the later t.A is dropped and the first spelling is
                                // kept.
                                if (ti.TableName.ToUpper() + ti.FieldName.ToUpper() == to.TableName.ToUpper() + to.FieldName.ToUpper())
                                {
                                    found = true;
                                    break;
                                }
                            }
                        }
                        if (!found)
                        {
                            outItems.Add(ti);
                        }
                    }
                }

                return outItems;
            }
        }
    }
}

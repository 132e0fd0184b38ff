/*
 * Holds the parsed SELECT-list parts and answers questions about them: whether a TOP_N, DISTINCT
 * or ALLFIELDS pattern is present, which table fields are referenced, and the list with repeated
 * plain fields removed. The list passed in is kept by reference and returned as is by Items, so
 * each property scans its current contents on every call.
 */
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using SQL_Planner.Interfaces;
using System.Collections.Generic;


namespace SQL_Planner.SELECTStatement
{
    public class SELECTClause
    {
        // Member Variables
        List<ISQLPatternEater> _SELECTparts = null;

        // Properties

        /// <summary>Returns the TOP N pattern if one exists in the SELECT clause</summary>
        public Evdavia.UNISQL.SQL_Patterns.SELECTPatterns.TOP_N TOP
        {
            get
            {
                // Returns the first part whose type is exactly TOP_N, so a subclass would not
                // match; null means the list has none.
                for (int index = 0; index < _SELECTparts.Count; index++)
                {
                    if (_SELECTparts[index].GetType() == typeof(Evdavia.UNISQL.SQL_Patterns.SELECTPatterns.TOP_N))
                    {
                        return (Evdavia.UNISQL.SQL_Patterns.SELECTPatterns.TOP_N)_SELECTparts[index];
                    }
                }
                return null;

            }
        }

        /// <summary>Returns the DISTINCT pattern if one exists in the SELECT clause
        /// Developer Note: In the case of SELECT DISTINCT(year(delivery_date)), returns the DISTINCT
        /// </summary>
        public Evdavia.UNISQL.SQL_Patterns.SELECTPatterns.DISTINCT DISTINCT
        {
            get
            {
                // Same first-exact-match search as TOP, here for the DISTINCT pattern.
                for (int index = 0; index < _SELECTparts.Count; index++)
                {
                    if (_SELECTparts[index].GetType() == typeof(Evdavia.UNISQL.SQL_Patterns.SELECTPatterns.DISTINCT))
                    {
                        return (Evdavia.UNISQL.SQL_Patterns.SELECTPatterns.DISTINCT)_SELECTparts[index];
                    }
                }
                return null;
            }
        }

        public Evdavia.UNISQL.SQL_Patterns.DatabasePatterns.ALLFIELDS ALLFIELDS
        {
            get
            {
                // Same search, here for the ALLFIELDS pattern. The as-cast cannot yield null
                // because the exact type has just been checked.
                for (int index = 0; index < _SELECTparts.Count; index++)
                {
                    if (_SELECTparts[index].GetType() == typeof(Evdavia.UNISQL.SQL_Patterns.DatabasePatterns.ALLFIELDS))
                    {
                        return _SELECTparts[index] as Evdavia.UNISQL.SQL_Patterns.DatabasePatterns.ALLFIELDS;
                    }
                }
                return null;
            }
        }

        // Constructors

        public SELECTClause(List<ISQLPatternEater> SELECTParts)
        {
            _SELECTparts = SELECTParts;
        }

        public List<ISQLPatternEater> Items
        {
            get
            {
                return _SELECTparts;
            }
        }

        /// <summary>
        /// Collects the fields that each item reports through its own FieldsInvolved. Repeats are
        /// dropped by table and field name ignoring case, and the first spelling seen is the one
        /// returned.
        /// </summary>
        public List<TABLEFIELDSPECIFIER> FieldsInvolved
        {
            get
            {
                List<TABLEFIELDSPECIFIER> retVal = new List<TABLEFIELDSPECIFIER>();
                bool exists = false;
                foreach (ISQLPatternEater it in Items)
                {
                    foreach (TABLEFIELDSPECIFIER t in it.FieldsInvolved)
                    {
                        exists = false;
                        foreach (TABLEFIELDSPECIFIER existt in retVal)
                        {
                            if ((t.TableName.ToUpper() == existt.TableName.ToUpper()) && (t.FieldName.ToUpper() == existt.FieldName.ToUpper()))
                            {
                                exists = true;
                                break;
                            }
                        }
                        if (!exists)
                        {
                            retVal.Add(t);
                        }
                    }
                }
                return retVal;
            }

        }

        /// <summary>
        /// Keeps every item that is not exactly a TABLEFIELDSPECIFIER, repeats included, and drops
        /// a plain field whose upper-cased table and field names equal those of an earlier plain
        /// field. For T.a, an aggregate and t.A, the result is T.a and the aggregate, in the same
        /// order.
        /// </summary>
        public List<ISQLPatternEater> DistinctItems
        {
            get
            {
                List<ISQLPatternEater> retVal = new List<ISQLPatternEater>();
                List<ISQLPatternEater> returnedItems = Items;
                for (int index = 0; index < returnedItems.Count; index++)
                {
                    ISQLPatternEater retItem = returnedItems[index];
                    if (returnedItems[index].GetType() != typeof(TABLEFIELDSPECIFIER))
                    {
                        retVal.Add(retItem);
                    }
                    else
                    {

                        TABLEFIELDSPECIFIER retTblFld = (TABLEFIELDSPECIFIER)returnedItems[index];
                        bool exists = false;
                        // Only earlier plain fields are compared, so a field never matches an
                        // aggregate or any other item that merely refers to it.
                        for (int retValIdx = 0; retValIdx < retVal.Count; retValIdx++)
                        {
                            if (retVal[retValIdx].GetType() == typeof(TABLEFIELDSPECIFIER))
                            {
                                TABLEFIELDSPECIFIER existTbl = (TABLEFIELDSPECIFIER)retVal[retValIdx];
                                if ((retTblFld.TableName.ToUpper() + retTblFld.FieldName.ToUpper()) == (existTbl.TableName.ToUpper() + existTbl.FieldName.ToUpper()))
                                {
                                    exists = true;
                                    break;
                                }
                            }
                        }
                        if (!exists)
                        {
                            retVal.Add(retTblFld);
                        }
                    }
                }
                return retVal;
            }
        }
    }
}

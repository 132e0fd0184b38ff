/*
 * Holds the parsed WHERE parts and reports the table fields they reference, with repeats removed
 * by table and field name ignoring case.
 */
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using System.Collections.Generic;

namespace SQL_Planner.SELECTStatement
{
    public class WHEREClause
    {
        // Member Variables
        List<ISQLPatternEater> _WHEREparts = null;

        // Constructors

        public WHEREClause(List<ISQLPatternEater> WHEREParts)
        {
            // The list is kept by reference, so Items and FieldsInvolved see later changes the
            // caller makes to it.
            _WHEREparts = WHEREParts;
        }

        // Properties

        public List<ISQLPatternEater> Items
        {
            get
            {
                return _WHEREparts;
            }
        }

        public List<TABLEFIELDSPECIFIER> FieldsInvolved
        {
            get
            {
                List<TABLEFIELDSPECIFIER> retVal = new List<TABLEFIELDSPECIFIER>();
                // An empty list gives an empty result. Otherwise the first part must be a
                // CONDITIONCONTAINER, and any later parts are not inspected.
                if (this._WHEREparts.Count > 0)
                {
                    // WHERE items are already grouped in a CONDITIONCONTAINER,
                    // so we just drill into the first item.
                    foreach (TABLEFIELDSPECIFIER t in (this._WHEREparts[0] as CONDITIONCONTAINER).FieldsInvolved)
                    {
                        // The first occurrence of each field is kept, so T.ID followed by t.id
                        // returns only T.ID.
                        bool found = false;
                        foreach (TABLEFIELDSPECIFIER found_t in retVal)
                        {
                            if ((found_t.TableName.ToUpper() == t.TableName.ToUpper()) &&
                                (found_t.FieldName.ToUpper() == t.FieldName.ToUpper()))
                            {
                                found = true;
                                break;
                            }
                        }
                        if (!found)
                        {
                            retVal.Add(t);
                        }
                    }
                }
                return retVal;
            }
        }
    }
}

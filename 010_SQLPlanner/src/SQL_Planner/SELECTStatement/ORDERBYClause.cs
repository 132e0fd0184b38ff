/*
 * Renders the ORDER BY clause from its parsed parts, writing each one through
 * Utilities.GetCorrectToString with an optional renamer.
 */
using SQL_Planner.Interfaces;
using System.Collections.Generic;

using static SQL_Planner.Utilities;

namespace SQL_Planner.SELECTStatement
{
    public class ORDERBYClause
    {
        // Member Variables
        List<ISQLPatternEater> _ORDERBYparts = null;

        // Constructors

        public ORDERBYClause(List<ISQLPatternEater> ORDERBYParts)
        {
            _ORDERBYparts = ORDERBYParts;
        }

        // Methods

        public override string ToString()
        {
            return ToString(null);
        }

        /// <summary>
        /// Parts are separated by commas with no spaces. An empty list returns an empty string, and
        /// any other result starts with a space so callers can append it directly.
        /// </summary>
        public string ToString(Renamer renamer)
        {
            string retVal = "";
            foreach (ISQLPatternEater pattern in _ORDERBYparts)
            {
                if (retVal != "")
                {
                    retVal += ",";
                }
                retVal += Utilities.GetCorrectToString(pattern, renamer);
            }
            if (retVal != "")
            {
                retVal = " ORDER BY " + retVal;
            }
            return retVal;
        }
    }
}

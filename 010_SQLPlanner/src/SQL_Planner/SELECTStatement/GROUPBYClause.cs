/*
 * Renders the GROUP BY clause from its parsed parts, writing each one through
 * Utilities.GetCorrectToString with an optional renamer.
 */
using SQL_Planner.Interfaces;
using System.Collections.Generic;
using static SQL_Planner.Utilities;

namespace SQL_Planner.SELECTStatement
{
    public class GROUPBYClause
    {
        // Member Variables
        List<ISQLPatternEater> _GROUPBYparts = null;

        // Constructors

        public GROUPBYClause(List<ISQLPatternEater> GROUPBYParts)
        {
            _GROUPBYparts = GROUPBYParts;
        }

        // Methods

        public override string ToString()
        {
            return ToString(null);
        }

        /// <summary>
        /// Parts are separated by commas with no spaces. An empty list gives an empty string
        /// instead of a bare keyword, and any other result starts with a space so it can follow
        /// earlier clause text.
        /// </summary>
        public string ToString(Renamer renamer)
        {
            string retVal = "";
            foreach (ISQLPatternEater pattern in _GROUPBYparts)
            {
                if (retVal != "")
                {
                    retVal += ",";
                }
                retVal += Utilities.GetCorrectToString(pattern, renamer);
            }
            if (retVal != "")
            {
                retVal = " GROUP BY " + retVal;
            }
            return retVal;
        }
    }
}

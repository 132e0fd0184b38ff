/*
 * Renders the stored GROUP BY parts as a comma-separated list prefixed by " GROUP BY ", passing an
 * optional renamer through Utilities.GetCorrectToString. An empty part list renders as an empty
 * string, so it can be appended as is.
 */
using System.Collections.Generic;
using SQL_Planner.Interfaces;

namespace SQL_Planner.SELECTStatement
{
    public class GROUPBYClause
    {
        private List<ISQLPatternEater> _GROUPBYparts;

        public GROUPBYClause(List<ISQLPatternEater> GROUPBYParts)
        {
            _GROUPBYparts = GROUPBYParts;
        }

        public override string ToString()
        {
            return this.ToString(null);
        }

        public string ToString(Utilities.Renamer renamer)
        {
            string s = "";

            foreach (ISQLPatternEater p in _GROUPBYparts)
            {
                if (s != "") { s += ","; }
                s += Utilities.GetCorrectToString(p, renamer);
            }

            if (s != "") { s = " GROUP BY " + s; }
            return s;
        }
    }
}

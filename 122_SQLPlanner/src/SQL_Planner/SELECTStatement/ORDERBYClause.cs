using System;
using System.Collections.Generic;
using SQL_Planner.Interfaces;

namespace SQL_Planner.SELECTStatement
{
    public class ORDERBYClause
    {
        private List<ISQLPatternEater> _ORDERBYparts;

        public ORDERBYClause(List<ISQLPatternEater> ORDERBYParts)
        {
            _ORDERBYparts = ORDERBYParts;
        }

        public override string ToString()
        {
            return this.ToString(null, new List<String>());
        }

        /// <summary>
        /// selectFields must not be null; passing an empty list keeps every key as its rendered
        /// field text.
        /// </summary>
        public string ToString(Utilities.Renamer renamer, List<String> selectFields)
        {
            string s = "";

            foreach (ISQLPatternEater p in _ORDERBYparts)
            {
                if (s != "") { s += ","; }

                String targetField = Utilities.GetCorrectToString(p, renamer);

                // A key that matches a select item exactly is written as its 1-based position,
                // e.g. the third select item becomes "3". The match is case-sensitive.
                int orderKeyIndex = selectFields.IndexOf(targetField);
                // Treat this as integer and not as column name if it's found in select clause
                if (orderKeyIndex != -1)
                {
                    s += (orderKeyIndex + 1); // Index of column is 1-based instead of 0-based
                }
                else
                {
                    // Else, it's not in the select clause, so treat as field name
                    s += targetField;
                }
            }

            // With no parts, an empty string is returned rather than a bare " ORDER BY ".
            if (s != "") { s = " ORDER BY " + s; }
            return s;
        }
    }
}

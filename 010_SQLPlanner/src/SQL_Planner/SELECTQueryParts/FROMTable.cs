/*
 * Data holder for one table in a FROM clause: its name, how it is joined to the tables before it,
 * and the conditions of that join.
 */
using SQL_Planner.SQL_Patterns;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using System.Collections.Generic;


namespace SQL_Planner.SELECTQueryParts
{
    class FROMTable
    {
        public enum JoinType 
        {
            NONE,
            INNER,
            LEFT
        }

        // Properties

        public string TableName { get; set; }

        public JoinType Join { get; set; }

        public List<CONDITION> JoinConditions { get; set; }
    }
}

/*
 * Plain data holder for one table in a FROM list. It stores the table's name, a join kind from the
 * nested enum, and the conditions that join it.
 */
using System.Collections.Generic;
using SQL_Planner.SQL_Patterns;
using SQL_Planner.Interfaces;

namespace SQL_Planner.SELECTQueryParts
{
    class FROMTable
    {
        public string TableName { get; set; }
        public JoinType Join { get; set; }
        public List<CONDITION> JoinConditions { get; set; }

        public enum JoinType : int
        {
            NONE = 0,
            INNER = 1,
            LEFT = 2
        }
    }
}

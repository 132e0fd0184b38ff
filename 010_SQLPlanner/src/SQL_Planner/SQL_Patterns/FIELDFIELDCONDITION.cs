/*
 * Empty class with only a parameterless constructor.
 */
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using SQL_Planner.SQL_Token_Types.Keywords;

namespace SQL_Planner.SQL_Patterns
{
    class FIELDFIELDCONDITION
    {
        public FIELDFIELDCONDITION()
        {
        }
    }
}

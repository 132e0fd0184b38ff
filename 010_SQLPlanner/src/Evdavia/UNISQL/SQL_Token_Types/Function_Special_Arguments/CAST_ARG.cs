/*
 * Declares CAST_ARG as an empty class with no members.
 */
using SQL_Planner;
using SQL_Planner.Interfaces;

namespace Evdavia.UNISQL.SQL_Token_Types.Function_Special_Arguments
{
    class CAST_ARG
    {
    }
}

/*
 * A word token whose text is set outside this class. TryEat always throws, and ToString returns
 * AtePortion.
 */
using System;
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Unknown
{
    class UNKOWNWord : ISQLEater
    {
        public string AtePortion { get; set; }
        public EatResult AteResult { get; set; }

        public EatResult TryEat(String SQLDinner)
        {
            throw new Exception("I cannot eat SQL statements directly");
        }

        public override string ToString()
        {
            return AtePortion;
        }
    }
}

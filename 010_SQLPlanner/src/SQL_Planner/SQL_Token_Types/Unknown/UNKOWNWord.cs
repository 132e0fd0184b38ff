/*
 * Holds a word whose AtePortion is set by other code. TryEat always throws, and ToString returns
 * the stored portion.
 */
using System;
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Unknown
{
    class UNKOWNWord : ISQLEater
    {
        // Methods

        public EatResult TryEat(string SQLDinner)
        {
            throw new Exception("I cannot eat SQL statements directly");
        }

        // Properties

        public string AtePortion { get; set; }

        public EatResult AteResult { get; set; }

        public override string ToString()
        {
            return AtePortion;
        }


    }
}

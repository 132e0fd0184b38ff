/*
 * TryEat recognizes the word INNER at the start of the remaining SQL in any letter case and eats
 * its five characters with their original casing.
 */
using System;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Token_Types.Database;
using SQL_Planner.SQL_Token_Types.Unknown;

namespace SQL_Planner.SQL_Token_Types.Literals
{
    class StringLiteral : ISQLEater
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult retVal = new EatResult();

            retVal.Eater = this;
            retVal.AteSomething = false;
            retVal.AtePortion = "";

            // Only the prefix is tested, so any text that begins with those five letters matches.
            // A failed match leaves an empty portion.
            if (SQLDinner.ToUpper().IndexOf("INNER") == 0)
            {
                retVal.AteSomething = true;
                retVal.AtePortion = SQLDinner.Substring(0, 5);
            }

            this.AtePortion = retVal.AtePortion;
            this.AteResult = retVal;
            return retVal;
        }

        public EatResult AteResult { get; set; }

        public string AtePortion { get; set; }
    }

}

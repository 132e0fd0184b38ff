/*
 * Recognises MAX at the start of the input only when written with an opening bracket right after
 * it, in any letter case.
 */
using System;
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Aggregate_Functions
{
    class MAX : ISQLEater, IAggregateFunc, IFunction1Arg, IFunction
    {

        public EatResult TryEat(string SQLDinner)
        {
            EatResult result = new EatResult();

            result.Eater = this;
            result.AteSomething = false;
            result.AtePortion = "";

            // Checking the length first keeps Substring from throwing on input shorter than four
            // characters.
            if ((SQLDinner.Length >= 4) && (String.Compare(SQLDinner.Substring(0, 4), "MAX(", true) == 0))
            {
                result.AteSomething = true;
                // Three characters are eaten, so Max(x) yields Max and leaves (x); MAX (x) does
                // not match.
                result.AtePortion = SQLDinner.Substring(0, 3);
            }

            this.AtePortion = result.AtePortion;
            this.AteResult = result;

            return result;
        }

        public EatResult AteResult { get; set; }


        public string AtePortion { get; set; }

        public override string ToString()
        {
            return "MAX";
        }
    }
}

/*
 * Recognises MIN at the start of the input when an opening bracket follows with no gap, comparing
 * case-insensitively.
 */
using System;
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Aggregate_Functions
{
    class MIN : ISQLEater, IAggregateFunc, IFunction1Arg, IFunction
    {

        public EatResult TryEat(string SQLDinner)
        {
            EatResult result = new EatResult();

            result.Eater = this;
            result.AteSomething = false;
            result.AtePortion = "";

            // Input shorter than four characters fails here instead of making Substring throw.
            if ((SQLDinner.Length >= 4) && (String.Compare(SQLDinner.Substring(0, 4), "MIN(", true) == 0))
            {
                result.AteSomething = true;
                // Only the name is taken, so min(age) eats min and leaves the bracket for the next
                // token.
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
            return "MIN";
        }
    }
}

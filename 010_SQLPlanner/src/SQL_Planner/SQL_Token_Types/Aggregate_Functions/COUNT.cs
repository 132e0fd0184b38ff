/*
 * Recognises COUNT at the start of the input when an opening bracket follows directly, ignoring
 * case; ToString always gives the upper-case name.
 */
using System;
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Aggregate_Functions
{
    class COUNT : ISQLEater, IAggregateFunc, IFunction1Arg, IFunction
    {

        public EatResult TryEat(string SQLDinner)
        {
            EatResult result = new EatResult();

            result.Eater = this;
            result.AteSomething = false;
            result.AtePortion = "";

            // The length guard stops Substring(0, 6) from throwing on short input.
            if ((SQLDinner.Length >= 6) && (String.Compare(SQLDinner.Substring(0, 6), "COUNT(", true) == 0))
            {
                result.AteSomething = true;
                // Five characters are taken, so count(*) yields count and the bracket remains to
                // be eaten next.
                result.AtePortion = SQLDinner.Substring(0, 5);
            }

            this.AtePortion = result.AtePortion;
            this.AteResult = result;

            return result;
        }

        public EatResult AteResult { get; set; }


        public string AtePortion { get; set; }

        public override string ToString()
        {
            return "COUNT";
        }
    }
}

/*
 * Eats IN when the shared Utilities helper accepts it at the start of the input, and records the
 * attempt on the instance.
 */
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Keywords
{
    class IN : ISQLEater, IKeyword
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult result = new EatResult();

            result.Eater = this;
            result.AteSomething = false;
            result.AtePortion = "";

            if (Utilities.IsBeginMatchAndFollowedByWhiteSpace("IN", SQLDinner))
            {
                result.AteSomething = true;
                // Two characters are taken; AtePortion and AteResult are written on every call, so
                // after a miss they show an empty, failed result.
                result.AtePortion = SQLDinner.Substring(0, 2);
            }

            this.AtePortion = result.AtePortion;
            this.AteResult = result;

            return result;
        }

        public EatResult AteResult { get; set; }


        public string AtePortion { get; set; }
    }
}

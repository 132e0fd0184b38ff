/*
 * Eats NOT when the shared Utilities helper accepts it at the start of the input, and stores the
 * outcome on the instance.
 */
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Keywords
{
    class NOT : ISQLEater, IKeyword
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult result = new EatResult();

            result.Eater = this;
            result.AteSomething = false;
            result.AtePortion = "";

            if(Utilities.IsBeginMatchAndFollowedByWhiteSpace("NOT", SQLDinner))
            {
                result.AteSomething = true;
                // Three characters are reported as eaten; a miss leaves AtePortion empty and
                // AteSomething false.
                result.AtePortion = SQLDinner.Substring(0, 3);
            }

            this.AtePortion = result.AtePortion;
            this.AteResult = result;

            return result;
        }

        public EatResult AteResult { get; set; }


        public string AtePortion { get; set; }
    }
}

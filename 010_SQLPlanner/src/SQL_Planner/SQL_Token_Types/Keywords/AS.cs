/*
 * Eats the AS keyword when the shared Utilities helper accepts it at the start of the input, and
 * stores the outcome on the instance.
 */
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Keywords
{
    class AS : ISQLEater, IKeyword
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult result = new EatResult();

            result.Eater = this;
            result.AteSomething = false;
            result.AtePortion = "";

            if(Utilities.IsBeginMatchAndFollowedByWhiteSpace("AS", SQLDinner))
            {
                result.AteSomething = true;
                // Exactly two characters are eaten; everything after them stays for later eaters.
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

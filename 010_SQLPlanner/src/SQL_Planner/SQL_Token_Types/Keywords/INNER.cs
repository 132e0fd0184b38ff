/*
 * Eats INNER when the shared Utilities helper accepts it at the start of the input, and stores the
 * outcome on the instance.
 */
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Keywords
{
    class INNER : ISQLEater, IKeyword
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult result = new EatResult();

            result.Eater = this;
            result.AteSomething = false;
            result.AtePortion = "";

            if (Utilities.IsBeginMatchAndFollowedByWhiteSpace("INNER", SQLDinner))
            {
                result.AteSomething = true;
                // Five characters are eaten, keeping the input's own letters; the rest of the
                // input stays for later eaters.
                result.AtePortion = SQLDinner.Substring(0, 5);
            }


            this.AtePortion = result.AtePortion;
            this.AteResult = result;

            return result;
        }

        public EatResult AteResult { get; set; }


        public string AtePortion { get; set; }
    }
}

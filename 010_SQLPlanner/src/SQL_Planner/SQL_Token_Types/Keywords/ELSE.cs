/*
 * Eats ELSE when the shared Utilities helper accepts it at the start of the input, and records the
 * attempt on the instance.
 */
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Keywords
{
    class ELSE : ISQLEater, IKeyword
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult result = new EatResult();

            result.Eater = this;
            result.AteSomething = false;
            result.AtePortion = "";

            if (Utilities.IsBeginMatchAndFollowedByWhiteSpace("ELSE", SQLDinner))
            {
                result.AteSomething = true;
                // The portion taken is the first four characters of the input, keeping their
                // original letters.
                result.AtePortion = SQLDinner.Substring(0, 4);
            }


            this.AtePortion = result.AtePortion;
            this.AteResult = result;

            return result;
        }

        public EatResult AteResult { get; set; }


        public string AtePortion { get; set; }
    }
}

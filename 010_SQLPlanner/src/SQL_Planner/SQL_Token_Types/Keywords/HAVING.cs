/*
 * Eats HAVING when the shared Utilities helper accepts it at the start of the input, and keeps the
 * result on the instance.
 */
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Keywords
{
    class HAVING : ISQLEater, IKeyword
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult result = new EatResult();

            result.Eater = this;
            result.AteSomething = false;
            result.AtePortion = "";

            if(Utilities.IsBeginMatchAndFollowedByWhiteSpace("HAVING", SQLDinner))
            {
                result.AteSomething = true;
                // Six characters, the length of HAVING, are taken; a failed call still resets
                // AtePortion to an empty string.
                result.AtePortion = SQLDinner.Substring(0, 6);
            }

            this.AtePortion = result.AtePortion;
            this.AteResult = result;

            return result;
        }

        public EatResult AteResult { get; set; }


        public string AtePortion { get; set; }
    }
}

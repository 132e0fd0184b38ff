/*
 * Eats WHEN when the shared Utilities helper accepts it at the start of the input, and keeps the
 * result on the instance.
 */
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Keywords
{
    class WHEN : ISQLEater, IKeyword
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult result = new EatResult();

            result.Eater = this;
            result.AteSomething = false;
            result.AtePortion = "";

            if (Utilities.IsBeginMatchAndFollowedByWhiteSpace("WHEN", SQLDinner))
            {
                result.AteSomething = true;
                // The first four characters are taken; AteResult is replaced on every call, so it
                // always reflects the latest attempt.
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

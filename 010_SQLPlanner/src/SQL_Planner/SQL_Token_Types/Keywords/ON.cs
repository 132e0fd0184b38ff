/*
 * Eats ON when the shared Utilities helper accepts it at the start of the input, and keeps the
 * result on the instance.
 */
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Keywords
{
    class ON : ISQLEater, IKeyword
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult result = new EatResult();

            result.Eater = this;
            result.AteSomething = false;
            result.AtePortion = "";

            if (Utilities.IsBeginMatchAndFollowedByWhiteSpace("ON", SQLDinner))
            {
                result.AteSomething = true;
                // Only two characters are taken; AtePortion and AteResult always describe the
                // latest call, failed ones included.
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

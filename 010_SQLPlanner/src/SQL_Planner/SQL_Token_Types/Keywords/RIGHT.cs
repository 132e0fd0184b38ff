/*
 * Eats RIGHT when the shared Utilities helper accepts it at the start of the input, and records
 * the attempt on the instance.
 */
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Keywords
{
    class RIGHT : ISQLEater, IKeyword
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult result = new EatResult();

            result.Eater = this;
            result.AteSomething = false;
            result.AtePortion = "";

            if (Utilities.IsBeginMatchAndFollowedByWhiteSpace("RIGHT", SQLDinner))
            {
                result.AteSomething = true;
                // Five characters are taken; a failed call still resets AtePortion to an empty
                // string.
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

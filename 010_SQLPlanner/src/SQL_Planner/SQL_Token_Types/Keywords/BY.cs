/*
 * Eats BY when the shared Utilities helper accepts it at the start of the input, and keeps the
 * result on the instance.
 */
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Keywords
{
    class BY : ISQLEater, IKeyword
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult result = new EatResult();

            result.Eater = this;
            result.AteSomething = false;
            result.AtePortion = "";

            if (Utilities.IsBeginMatchAndFollowedByWhiteSpace("BY", SQLDinner))
            {
                result.AteSomething = true;
                // Two characters are reported as eaten; a failed call still overwrites AtePortion
                // with an empty string.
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

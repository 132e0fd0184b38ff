/*
 * Eats LEFT when the shared Utilities helper accepts it at the start of the input, and records the
 * attempt on the instance.
 */
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Keywords
{
    class LEFT : ISQLEater, IKeyword
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult result = new EatResult();

            result.Eater = this;
            result.AteSomething = false;
            result.AtePortion = "";

            if (Utilities.IsBeginMatchAndFollowedByWhiteSpace("LEFT", SQLDinner))
            {
                result.AteSomething = true;
                // Four characters are taken; whatever follows LEFT is left for the next eater in
                // the input.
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

/*
 * Eats OR when the shared Utilities helper accepts it at the start of the input, and records the
 * attempt on the instance. ToString always gives OR.
 */
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Keywords
{
    class OR : ISQLEater, IKeyword, IBooleanOperator
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult result = new EatResult();

            result.Eater = this;
            result.AteSomething = false;
            result.AtePortion = "";

            if (Utilities.IsBeginMatchAndFollowedByWhiteSpace("OR", SQLDinner))
            {
                result.AteSomething = true;
                // Two characters are taken from the input as written, while ToString prints the
                // fixed upper-case text.
                result.AtePortion = SQLDinner.Substring(0, 2);
            }

            this.AtePortion = result.AtePortion;
            this.AteResult = result;

            return result;
        }

        public EatResult AteResult { get; set; }


        public string AtePortion { get; set; }

        public override string ToString()
        {
            return "OR";
        }

    }
}

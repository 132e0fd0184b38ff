/*
 * Eats AND when the shared Utilities helper accepts it at the start of the input, and records the
 * outcome on the instance. ToString always yields AND.
 */
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Keywords
{
    class AND : ISQLEater, IKeyword, IBooleanOperator
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult result = new EatResult();

            result.Eater = this;
            result.AteSomething = false;
            result.AtePortion = "";

            if(Utilities.IsBeginMatchAndFollowedByWhiteSpace("AND", SQLDinner))
            {
                result.AteSomething = true;
                // The eaten portion comes from the input, so it keeps the input's own letters even
                // though ToString prints the fixed text.
                result.AtePortion = SQLDinner.Substring(0, 3);
            }

            this.AtePortion = result.AtePortion;
            this.AteResult = result;

            return result;
        }

        public EatResult AteResult { get; set; }


        public string AtePortion { get; set; }

        public override string ToString()
        {
            return "AND";
        }

    }

}

/*
 * Recognises the DISTINCT keyword at the start of the remaining SQL text and returns an EatResult.
 * The instance also keeps that result, and each call replaces it.
 */
using SQL_Planner;
using SQL_Planner.Interfaces;

namespace Evdavia.UNISQL.SQL_Token_Types.Keywords
{
    class DISTINCT : ISQLEater, IKeyword
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult er = new EatResult();
            er.Eater = this;
            er.AteSomething = false;
            er.AtePortion = "";

            // Acceptance rests entirely on the Utilities helper. On success, AtePortion is the
            // first eight characters, so the following white space stays outside the eaten
            // portion.
            if (Utilities.IsBeginMatchAndFollowedByWhiteSpace("DISTINCT", SQLDinner))
            {
                er.AteSomething = true;
                er.AtePortion = SQLDinner.Substring(0, 8);
            }

            AtePortion = er.AtePortion;
            AteResult = er;
            return er;
        }

        public EatResult AteResult { get; set; }

        public string AtePortion { get; set; }

        public override string ToString()
        {
            return "DISTINCT";
        }

    }
}

/*
 * Recognises the TOP keyword at the start of the remaining SQL text and returns an EatResult. The
 * instance also keeps that result, and each call replaces it.
 */
using SQL_Planner;
using SQL_Planner.Interfaces;

namespace Evdavia.UNISQL.SQL_Token_Types.Keywords
{
    class TOP : ISQLEater, IKeyword
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult er = new EatResult();
            er.Eater = this;
            er.AteSomething = false;
            er.AtePortion = "";

            // Acceptance rests entirely on the Utilities helper. On success, AtePortion is the
            // first three characters, so for "TOP 10" the space and number are not included.
            if (Utilities.IsBeginMatchAndFollowedByWhiteSpace("TOP", SQLDinner))
            {
                er.AteSomething = true;
                er.AtePortion = SQLDinner.Substring(0, 3);
            }

            AtePortion = er.AtePortion;
            AteResult = er;
            return er;
        }
        public EatResult AteResult { get; set; }

        public string AtePortion { get; set; }

        public override string ToString()
        {
            return "TOP";
        }
    }
}

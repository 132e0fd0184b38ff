/*
 * Recognises NOW at the start of the remaining SQL text, either with or without a following
 * bracket, and returns an EatResult. The instance also keeps that result, and ToString renders the
 * token as GETDATE.
 */
using System;
using SQL_Planner;
using SQL_Planner.Interfaces;

namespace Evdavia.UNISQL.SQL_Token_Types.NonSQLFunctions
{
    public class NOW : ISQLEater, IFunction0Arg
    {

        public EatResult TryEat(string SQLDinner)
        {
            EatResult er = new EatResult();
            er.Eater = this;
            er.AteSomething = false;
            er.AtePortion = "";

            // At least five characters are required before any test runs, so input such as "NOW)"
            // or "NOW" alone is never matched, even though the four-character tests below could
            // fit it.
            if (SQLDinner.Length >= 5)
           {
                // Accepts NOW followed directly by "(", ")" or ",", then " ," with one space, and
                // finally any case the white-space helper reports. For "now, x", AtePortion is
                // "now".
                if ((String.Compare(SQLDinner.Substring(0, 4), "NOW(", true) == 0) ||
                    (String.Compare(SQLDinner.Substring(0, 4), "NOW)", true) == 0) ||
                    (String.Compare(SQLDinner.Substring(0, 4), "NOW,", true) == 0) ||
                    (String.Compare(SQLDinner.Substring(0, 5), "NOW ,", true) == 0) ||
                    (Utilities.IsBeginMatchAndFollowedByWhiteSpace("NOW", SQLDinner)))
                {
                    er.AteSomething = true;
                    er.AtePortion = SQLDinner.Substring(0, 3);
                }
            }
            AtePortion = er.AtePortion;
            AteResult = er;
            return er;
        }
        public EatResult AteResult { get; set; }

        public string AtePortion { get; set; }

        public override string ToString()
        {
            return "GETDATE";
        }
    }
}

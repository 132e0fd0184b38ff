/*
 * Recognises ASC in two ways: through the shared helper check, or written directly before a comma
 * right after a WhiteSpace token. ToString always yields ASC.
 */
using System;
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Keywords
{
    class ASC : ISQLEater, IKeyword, IBooleanOperator
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult result = new EatResult();
            result.Eater = this;
            result.AteSomething = false;
            result.AtePortion = "";

            bool matched = false;

            matched = Utilities.IsBeginMatchAndFollowedByWhiteSpace("ASC", SQLDinner);

            // This fallback is compared without regard to case and applies only when the static
            // Utilities.LastEaten shows white space came before; with no previous token recorded
            // it fails.
            if(!matched && (SQLDinner.Length >= 4) && (String.Compare(SQLDinner.Substring(0,4), "ASC,", true) == 0) && (Utilities.LastEaten != null) && (Utilities.LastEaten.GetType() == typeof(WhiteSpace)))
            {
                matched = true;
            }

            if(matched)
            {
                result.AteSomething = true;
                // Only ASC is taken, so in ASC, the comma remains for its own eater.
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
            return "ASC";
        }
    }
}

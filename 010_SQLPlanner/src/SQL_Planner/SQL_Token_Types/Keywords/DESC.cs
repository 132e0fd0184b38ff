/*
 * Recognises DESC through the shared helper check, or directly before a comma when the previous
 * token was white space. ToString always returns DESC.
 */
using System;
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Keywords
{
    class DESC : ISQLEater, IKeyword, IBooleanOperator
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult result = new EatResult();
            result.Eater = this;
            result.AteSomething = false;
            result.AtePortion = "";

            bool matched = false;

            matched = Utilities.IsBeginMatchAndFollowedByWhiteSpace("DESC", SQLDinner);

            // The comma form is compared case-insensitively and needs Utilities.LastEaten to be a
            // WhiteSpace; a null LastEaten makes it fail.
            if (!matched && (SQLDinner.Length >= 5) && (String.Compare(SQLDinner.Substring(0, 5), "DESC,", true) == 0) && (Utilities.LastEaten != null) && (Utilities.LastEaten.GetType() == typeof(WhiteSpace)))
            {
                matched = true;
            }


            if (matched)
            {
                result.AteSomething = true;
                // Four characters are taken, so in DESC, the comma is left unconsumed for the next
                // eater.
                result.AtePortion = SQLDinner.Substring(0, 4);
            }


            this.AtePortion = result.AtePortion;
            this.AteResult = result;

            return result;
        }

        public EatResult AteResult { get; set; }


        public string AtePortion { get; set; }
        
        public override string ToString()
        {
            return "DESC";
        }
    }
}

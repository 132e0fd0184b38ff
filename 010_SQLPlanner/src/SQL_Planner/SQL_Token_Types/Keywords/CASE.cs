/*
 * Recognises CASE with its own check instead of the shared helper. The keyword must start the
 * input and be followed by white space or nothing, and the token eaten before it must be white
 * space, a comma or an opening bracket.
 */
using System;
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Keywords
{
    class CASE : ISQLEater, IKeyword
    {

        private bool IsCASEMatch(string matchString, string wholeString)
        {
            bool result = true;
            string check = wholeString;

            // The input is uppercased before the search, so the match ignores case and matchString
            // must be given in upper case.
            if (check.ToUpper().IndexOf(matchString) == 0)
            {
                check = check.Substring(matchString.Length);
                // CASE at the very end of the input matches; otherwise a fresh WhiteSpace eater
                // must accept the remainder, so CASEY fails on Y.
                if (check != "")
                {
                    WhiteSpace wStest = new WhiteSpace();
                    EatResult ws = wStest.TryEat(check);
                    if (!ws.AteSomething)
                    {
                        result = false;
                    }
                }
            }
            else
            {
                result = false;
            }

            // A null Utilities.LastEaten skips the neighbour rule; otherwise only WhiteSpace,
            // Comma or OpenRoundBracket may come before, so (CASE WHEN passes.
            if (Utilities.LastEaten != null)
            {
                result = result && ((Utilities.LastEaten.GetType() == typeof(WhiteSpace)) || (Utilities.LastEaten.GetType() == typeof(Comma)) || (Utilities.LastEaten.GetType() == typeof(OpenRoundBracket)));
            }

            return result;
        }

        public EatResult TryEat(string SQLDinner)
        {
            EatResult result = new EatResult();

            result.Eater = this;
            result.AteSomething = false;
            result.AtePortion = "";

            if (IsCASEMatch("CASE", SQLDinner))
            {
                result.AteSomething = true;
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

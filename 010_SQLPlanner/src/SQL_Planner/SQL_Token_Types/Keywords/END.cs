/*
 * Recognises END with its own check. It must start the input and be followed by white space, a
 * comma, a closing bracket or nothing, and the previous token must be white space.
 */
using System;
using SQL_Planner.Interfaces;
namespace SQL_Planner.SQL_Token_Types.Keywords
{
    class END : ISQLEater, IKeyword
    {
        private bool IsENDMatch(string matchString, string wholeString)
        {
            bool result = true;
            string check = wholeString;

            // Uppercasing first makes the match ignore case, so matchString has to be upper case
            // for IndexOf to find it.
            if (check.ToUpper().IndexOf(matchString) == 0)
            {
                check = check.Substring(matchString.Length);
                if (check != "")
                {
                    // All three eaters try the same remainder and any one accepting is enough, so
                    // END, and END) match while ENDING fails on I.
                    WhiteSpace wStest = new WhiteSpace();
                    EatResult ws = wStest.TryEat(check);
                    Comma cTest = new Comma();
                    EatResult cm = cTest.TryEat(check);
                    CloseRoundBracket crbTest = new CloseRoundBracket();
				    EatResult crb = crbTest.TryEat(check);


					if (!ws.AteSomething && !cm.AteSomething && !crb.AteSomething)
                    {
                        result = false;
                    }
                }
            }
            else
            {
                result = false;
            }

            // This is stricter than CASE: with a previous token recorded, only WhiteSpace may come
            // before END, and a null LastEaten skips the rule.
            if (Utilities.LastEaten != null)
            {
                result = result && (Utilities.LastEaten.GetType() == typeof(WhiteSpace));
            }

            return result;
        }

        public EatResult TryEat(string SQLDinner)
        {
            EatResult result = new EatResult();

            result.Eater = this;
            result.AteSomething = false;
            result.AtePortion = "";

            if (IsENDMatch("END", SQLDinner))
            {
                result.AteSomething = true;
                // Only three letters are taken, so a comma or bracket after END stays for its own
                // eater.
                result.AtePortion = SQLDinner.Substring(0, 3);
            }


            this.AtePortion = result.AtePortion;
            this.AteResult = result;

            return result;
        }

        public EatResult AteResult { get; set; }


        public string AtePortion { get; set; }
    }
}

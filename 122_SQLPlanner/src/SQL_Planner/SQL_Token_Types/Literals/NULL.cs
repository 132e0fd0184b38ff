/*
 * Recognises the NULL keyword as a value token and renders it back as it was written. It is eaten
 * only when the previous token, read from shared Utilities.LastEaten, was whitespace.
 */
using System;
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Literals
{
    public class NULL : ISQLEater, IArgument, IOperand, IValue
    {
        public EatResult TryEat(String SQLDinner)
        {
            EatResult eres = new EatResult();
            eres.Eater = this;
            eres.AteSomething = false;
            eres.AtePortion = "";

            bool bPreviousItemWhiteSpace = false;

            // LastEaten is shared state set outside this class. When it is null, as before any
            // token has been eaten, NULL never matches.
            if (Utilities.LastEaten != null)
            {
                if (Utilities.LastEaten.GetType() == typeof(WhiteSpace))
                {
                    bPreviousItemWhiteSpace = true;
                }
            }

            if (bPreviousItemWhiteSpace)
            {
                // At least five characters are required, the keyword plus one after it. So NULL at
                // the very end of the input is not eaten here.
                if (SQLDinner.Length >= ("NULL".Length + 1))
                {
                    if (Utilities.IsBeginMatchAndFollowedByWhiteSpace(("NULL"), SQLDinner))
                    {
                        eres.AteSomething = true;
                        // The eaten text keeps the input's own casing. For example, "null " yields
                        // "null", and that is what ToString returns.
                        eres.AtePortion = SQLDinner.Substring(0, ("NULL".Length));
                    }
                }
            }

            this.AtePortion = eres.AtePortion;
            this.AteResult = eres;
            return eres;
        }

        public EatResult AteResult { get; set; }
        public string AtePortion { get; set; }

        public override string ToString()
        {
            return AtePortion;
        }


        public string Alias
        {
            get;
            set;
        }
    }
}

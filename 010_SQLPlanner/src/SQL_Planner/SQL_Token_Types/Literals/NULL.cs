/*
 * Tokenizer step for the NULL literal, which also serves as an argument or value whose text is the
 * eaten portion.
 */
using SQL_Planner.Interfaces;


namespace SQL_Planner.SQL_Token_Types.Literals
{
    public class NULL : ISQLEater, IArgument, IValue
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult retVal = new EatResult();

            retVal.Eater = this;
            retVal.AteSomething = false;
            retVal.AtePortion = "";

            #region NULL
            // Depends on Utilities.LastEaten, which the tokenizer sets, so NULL is only recognized
            // right after a WhiteSpace token and never when nothing has been eaten yet.
            bool lastIsWhitespace = false;

            // Rule: Before a null there has to be a space
            if (Utilities.LastEaten != null && (Utilities.LastEaten.GetType() == typeof(WhiteSpace)))
            {
                lastIsWhitespace = true;
            }
            if (lastIsWhitespace)
            {
                // Requiring at least five characters leaves room for a character after the word.
                // The four characters eaten keep the input's casing.
                if (SQLDinner.Length >= 5 && Utilities.IsBeginMatchAndFollowedByWhiteSpace("NULL", SQLDinner))
                {
                    retVal.AteSomething = true;
                    retVal.AtePortion = SQLDinner.Substring(0, 4);
                }
            }
            #endregion

            this.AtePortion = retVal.AtePortion;
            this.AteResult = retVal;
            return retVal;
        }

        public EatResult AteResult { get; set; }

        public string AtePortion { get; set; }

        public override string ToString()
        {
            return AtePortion;
        }

        public string Alias { get; set; }
    }
}

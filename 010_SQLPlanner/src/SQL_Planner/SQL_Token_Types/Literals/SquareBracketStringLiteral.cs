/*
 * Tokenizer step that eats a square-bracketed name, such as [My Table], from the start of the
 * remaining SQL, brackets included.
 */
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Literals
{
    // Represents a square-bracketed literal.
    class SquareBracketStringLiteral : ISQLEater
    {
        /// <summary>
        /// Text that does not start with [ gives AteSomething false and an empty portion.
        /// </summary>
        public EatResult TryEat(string SQLDinner)
        {
            EatResult retVal = new EatResult();

            retVal.Eater = this;
            retVal.AteSomething = false;
            retVal.AtePortion = "";

            #region QUOTE STRING
            bool isMatched = false;
            if (SQLDinner[0].ToString() == "[")
            {
                isMatched = true;
            }
            int idx = 0;
            while (isMatched)
            {
                if (idx > 0)
                {
                    // The first ] after the opening bracket ends the token, and there is no escape
                    // handling. If no ] appears, the rest of the input is eaten.
                    if (SQLDinner[idx].ToString() == "]")
                    {
                        isMatched = false;
                    }
                }
                retVal.AteSomething = true;
                retVal.AtePortion = SQLDinner.Substring(0, idx + 1);

                idx++;
                if (idx >= SQLDinner.Length)
                {
                    isMatched = false;
                    break;
                }
            }
            #endregion

            this.AtePortion = retVal.AtePortion;
            this.AteResult = retVal;
            return retVal;
        }

        public EatResult AteResult { get; set; }

        public string AtePortion { get; set; }
    }

}

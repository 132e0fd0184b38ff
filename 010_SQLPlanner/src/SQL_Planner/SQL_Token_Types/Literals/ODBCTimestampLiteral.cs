/*
 * Tokenizer step that eats an ODBC timestamp escape of the form {ts '...'} and writes it back
 * unchanged as an argument or value.
 */
using SQL_Planner.Interfaces;


namespace SQL_Planner.SQL_Token_Types.Literals
{
    class ODBCTimestampLiteral : ISQLEater, IArgument, IValue
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult retVal = new EatResult();

            retVal.Eater = this;
            retVal.AteSomething = false;
            retVal.AtePortion = "";

            #region QUOTE STRING
            bool isMatched = false;
            // Only text starting with {ts followed by a space matches, compared case-sensitively.
            // The length check keeps Substring from failing on shorter input.
            if (SQLDinner.Length >= 4 && SQLDinner.Substring(0, 4) == "{ts ")
            {
                isMatched = true;
            }
            int idx = 0;
            while (isMatched)
            {
                if (idx > 0)
                {
                    // Eating stops at the first closing brace after the opening one, and that
                    // brace is included. Without one, the rest of the input is eaten.
                    if (SQLDinner[idx].ToString() == "}")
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

        public override string ToString()
        {
            return AtePortion;
        }

        public string Alias { get; set; }
    }

}

/*
 * Tokenizer step that eats a double-quoted string from the start of the remaining SQL. A
 * configured escape sequence inside the string is kept as part of it and does not end it.
 */
using System;
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Literals
{
    // Represents a quote-string literal.
    // .
    // e.g.
    // None 
    class DoubleQuoteStringLiteral : ISQLEater
    {
        /// <summary>
        /// An empty sequence turns escape handling off; the value from the constructor is used as
        /// is.
        /// </summary>
        private string mstrDoubleQuoteEscapeSequence;

        public DoubleQuoteStringLiteral(string doubleQuoteEscapeSequence)
        {
            this.mstrDoubleQuoteEscapeSequence = doubleQuoteEscapeSequence;
        }

        public EatResult TryEat(string SQLDinner)
        {
            EatResult retVal = new EatResult();
            string sqlBuff = SQLDinner;
            retVal.Eater = this;
            retVal.AteSomething = false;
            retVal.AtePortion = "";

            #region QUOTE STRING
            bool isMatched = false;
            if (SQLDinner[0].ToString() == "\"")
            {
                isMatched = true;
            }
            int idx = 0;
            while (isMatched)
            {
                if (idx > 0)
                {
                    // sqlBuff holds the text from idx onward, so this test finds an escape
                    // starting at the current character and moves idx to its last character. With
                    // the escape "" the input "a""b" x is eaten as "a""b".
                    if (this.mstrDoubleQuoteEscapeSequence.Length > 0 && sqlBuff.IndexOf(this.mstrDoubleQuoteEscapeSequence) == 0)
                    {
                        idx += this.mstrDoubleQuoteEscapeSequence.Length - 1;
                    }
                    else if (SQLDinner[idx].ToString() == "\"")
                    {
                        isMatched = false;
                    }
                }
                retVal.AteSomething = true;
                retVal.AtePortion = SQLDinner.Substring(0, idx + 1);
                sqlBuff = SQLDinner.Substring(idx + 1);

                idx++;
                // With no closing quote the rest of the input is eaten, and AteSomething is still
                // true.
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

/*
 * Tokenizer step that eats a single-quoted string from the start of the remaining SQL and writes
 * it back unchanged as an argument or value. A configured escape sequence inside the string does
 * not end it.
 */
using System;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Token_Types.Database;
using SQL_Planner.SQL_Token_Types.Unknown;

namespace SQL_Planner.SQL_Token_Types.Literals
{
    // Represents a quote-string literal.
    // .
    // e.g.
    // None 
    public class SingleQuoteStringLiteral : ISQLEater, IArgument, IValue
    {
        /// <summary>
        /// An empty sequence turns escape handling off.
        /// </summary>
        private string mstrSingleQuoteEscapeSequence;

        public SingleQuoteStringLiteral(string singleQuoteEscapeSequence)
        {
            this.mstrSingleQuoteEscapeSequence = singleQuoteEscapeSequence;
        }

        public EatResult TryEat(string SQLDinner)
        {
            string sqlBuff = SQLDinner;
            EatResult retVal = new EatResult();

            retVal.Eater = this;
            retVal.AteSomething = false;
            retVal.AtePortion = "";

            #region QUOTE STRING
            bool isMatched = false;
            if (SQLDinner[0].ToString() == "'")
            {
                isMatched = true;
            }
            int idx = 0;
            while (isMatched)
            {
                if (idx > 0)
                {
                    // sqlBuff holds the text from idx onward, so this finds an escape starting at
                    // the current character and moves idx to its last character. With the escape
                    // '' the input 'it''s' x is eaten as 'it''s'.
                    if (this.mstrSingleQuoteEscapeSequence.Length > 0 && sqlBuff.IndexOf(this.mstrSingleQuoteEscapeSequence) == 0)
                    {
                        idx += this.mstrSingleQuoteEscapeSequence.Length - 1;
                    }
                    else if (SQLDinner[idx].ToString() == "'")
                    {
                        isMatched = false;
                    }
                }
                retVal.AteSomething = true;
                retVal.AtePortion = SQLDinner.Substring(0, idx + 1);
                sqlBuff = SQLDinner.Substring(idx + 1);

                idx++;
                // An unterminated string eats the rest of the input and still reports
                // AteSomething.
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

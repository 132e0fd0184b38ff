using System;
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Literals
{
    class DoubleQuoteStringLiteral : ISQLEater
    {
        string mstrDoubleQuoteEscapeSequence;

        /// <summary>
        /// An empty escape sequence turns escape handling off, so the first closing quote ends the
        /// literal.
        /// </summary>
        public DoubleQuoteStringLiteral(string doubleQuoteEscapeSequence)
        {
            mstrDoubleQuoteEscapeSequence = doubleQuoteEscapeSequence;
        }

        public EatResult TryEat(String SQLDinner)
        {
            EatResult eres = new EatResult();

            // operate on another string so SQLDinner remains unaffected
            // since this class is reused 

            string acopy = SQLDinner;
            #region Set Eater
            eres.Eater = this;
            #endregion

            #region Ate Nothing Default
            eres.AteSomething = false;
            eres.AtePortion = "";
            #endregion

            bool bCheckMoreChars = false;

            if (SQLDinner[0].ToString() == "\"")
                bCheckMoreChars = true;

            int i = 0;
            while (bCheckMoreChars == true)
            {
                if (i > 0) { 
                    // acopy holds the text after the character just eaten. An escape found at its
                    // start is skipped as a whole and does not end the literal.
                    if (mstrDoubleQuoteEscapeSequence.Length > 0 && acopy.IndexOf(mstrDoubleQuoteEscapeSequence) == 0) 
                    // if found at the zeroth index of SQLDinner
                    {

                        i += mstrDoubleQuoteEscapeSequence.Length - 1;
                       // modify i to match with the length of the escape sequence
                       // I had to do -1 because i increments at the end of the whole loop body
                       // so just to compensate, I had to do this :]
                    }
                    else if (SQLDinner[i].ToString() == "\"") bCheckMoreChars = false;
                }
                eres.AteSomething = true;
                eres.AtePortion = SQLDinner.Substring(0, i + 1);
                // Kept one character ahead of i so the escape check above looks at the next unread
                // text.
                acopy = SQLDinner.Substring(i + 1);
                i++;
                if (i >= SQLDinner.Length)
                {
                    bCheckMoreChars = false;
                    break;
                }
            }
            this.AtePortion = eres.AtePortion;
            this.AteResult = eres;
            return eres;
        }

        public EatResult AteResult { get; set; }
        public string AtePortion { get; set; }
    }
}

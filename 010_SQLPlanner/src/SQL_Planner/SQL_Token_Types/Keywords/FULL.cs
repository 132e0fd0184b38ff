/*
 * Tokenizer step that recognizes the FULL keyword at the start of the remaining SQL.
 */
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Token_Types.Database;
using SQL_Planner.SQL_Token_Types.Unknown;

using static SQL_Planner.Utilities;

namespace SQL_Planner.SQL_Token_Types.Keywords
{
    class FULL : ISQLEater, IKeyword
    {
        #region ISQLEater Members

        public EatResult TryEat(string SQLDinner)
        {
            EatResult retVal = new EatResult();

            retVal.Eater = this;
            retVal.AteSomething = false;
            retVal.AtePortion = "";

            // When the Utilities check accepts FULL here, the first four characters are eaten with
            // their original casing. Otherwise the result reports nothing eaten and an empty
            // portion, and the result is stored on the instance either way.
            if (Utilities.IsBeginMatchAndFollowedByWhiteSpace("FULL", SQLDinner))
            {
                retVal.AteSomething = true;
                retVal.AtePortion = SQLDinner.Substring(0, 4);
            }

            this.AtePortion = retVal.AtePortion;
            this.AteResult = retVal;
            return retVal;
        }

        public EatResult AteResult { get; set; }

        public string AtePortion { get; set; }
        #endregion
    }

}

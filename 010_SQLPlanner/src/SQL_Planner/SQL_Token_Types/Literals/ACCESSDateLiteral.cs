using SQL_Planner.Interfaces;
using System;
using System.Globalization;


namespace SQL_Planner.SQL_Token_Types.Literals
{
    /// <summary>
    /// Reads a #...# date literal. When not in the native context, it is written back as an ODBC {ts}
    /// timestamp.
    /// </summary>
    class ACCESSDateLiteral : ISQLEater, IArgument, IValue
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult retVal = new EatResult();

            retVal.Eater = this;
            retVal.AteSomething = false;
            retVal.AtePortion = "";

            #region QUOTE STRING
            bool isMatched = false;
            // Reads index 0 without checking the length, so empty input throws.
            if (SQLDinner[0].ToString() == "#")
            {
                isMatched = true;
            }
            int idx = 0;
            while (isMatched)
            {
                // Index 0 is the opening #, so the search for the closing # starts from index 1.
                // The closing # is included in the portion.
                if (idx > 0)
                {
                    if (SQLDinner[idx].ToString() == "#")
                    {
                        isMatched = false;
                    }
                }
                retVal.AteSomething = true;
                retVal.AtePortion = SQLDinner.Substring(0, idx + 1);

                idx++;
                // An unclosed literal takes the rest of the input.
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
            if (Utilities.CurrentSQLExecutionContext == Utilities.SQLExecutionContext.Native)
            {
                return AtePortion;
            }
            else
            {
                // DateTime.Parse reads the month-first literal with the invariant culture, so
                // "#01/02/2000#" is January 2. The result is always printed in the fixed
                // yyyy-MM-dd HH:mm:ss form.
                string dateVal = AtePortion.Replace("#", "");
                // Date should be in format: {ts '1997-08-29 02:14:00'}
                return "{ts '" + DateTime.Parse(dateVal, CultureInfo.InvariantCulture).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) + "'}";
            }
        }

        /// <summary>
        /// Date literals cannot carry an alias, so both reading and setting one throw.
        /// </summary>
        public string Alias { get { throw new Exception("Alias not allowed on " + this.GetType().Name); } 
            set { throw new Exception("Alias not allowed on " + this.GetType().Name);} }
    }

}

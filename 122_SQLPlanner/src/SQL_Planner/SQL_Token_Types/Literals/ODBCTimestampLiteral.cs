/*
 * Eats an ODBC timestamp escape that starts with "{ts " and runs through the first closing brace.
 * ToString returns it unchanged for SQL Server and otherwise re-emits it as a quoted yyyy-MM-dd
 * HH:mm:ss string.
 */
using System;
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Literals
{
    class ODBCTimestampLiteral : ISQLEater, IArgument, IOperand, IValue
    {
        public EatResult TryEat(String SQLDinner)
        {
            EatResult eres = new EatResult();
            eres.Eater = this;
            eres.AteSomething = false;
            eres.AtePortion = "";

            bool bCheckMoreChars = false;

            if (SQLDinner.Length >= 4)
            {
                if ((SQLDinner.Substring(0, 4).Replace("'", "") == "{ts "))
                    bCheckMoreChars = true;
            }

            int i = 0;
            while (bCheckMoreChars == true)
            {
                // As with the other brace literals, index 0 is skipped and the brace is included.
                // Unterminated input is eaten to its end.
                if (i > 0) if (SQLDinner[i].ToString() == "}") bCheckMoreChars = false;
                eres.AteSomething = true;
                eres.AtePortion = SQLDinner.Substring(0, i + 1);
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

        public override string ToString()
        {

            if (Utilities.CurrentSQLExecutionContext != SQLExecutionContext.SQLServer)
            {
                // The ts marker, braces and quotes are stripped, and the rest is parsed with the
                // current culture.
                string timestampAsString =
                    AtePortion.Replace("{ts", "").Replace("}", "").Replace("'", "").Trim();
                // The output format has no fraction, so fractional seconds are dropped from the
                // rendered value.
                return "'" + DateTime.Parse(timestampAsString).ToString("yyyy-MM-dd HH:mm:ss") + "'";
            }
            else
            {
                return AtePortion;
            }
        }


        public string Alias
        {
            get;
            set;
        }
    }
}

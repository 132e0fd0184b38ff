/*
 * Eats an Access-style date literal enclosed in # characters. ToString emits it unchanged for SQL
 * Server or as a quoted ISO-style timestamp for any other context. The literal cannot take an
 * alias: both accessors throw.
 */
using System;
using System.Globalization;
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Literals
{
    class ACCESSDateLiteral : ISQLEater, IArgument, IOperand, IValue
    {
        public EatResult TryEat(String SQLDinner)
        {
            EatResult eres = new EatResult();
            eres.Eater = this;
            eres.AteSomething = false;
            eres.AtePortion = "";

            bool bCheckMoreChars = false;

            // The input must not be empty, or indexing throws. A first character other than #
            // means nothing is eaten.
            if (SQLDinner[0].ToString() == "#")
                bCheckMoreChars = true;

            int i = 0;
            while (bCheckMoreChars == true)
            {
                // The check is skipped at index 0 so the opening # is not taken as the closing
                // one. The closing # is still included, because the portion is taken after the
                // check. For example, "#1/2/2010# AND" eats "#1/2/2010#".
                if (i > 0) if (SQLDinner[i].ToString() == "#") bCheckMoreChars = false;
                eres.AteSomething = true;
                eres.AtePortion = SQLDinner.Substring(0, i + 1);
                i++;
                // An unterminated literal eats the rest of the input.
                if (i >= SQLDinner.Length)
                {
                    bCheckMoreChars = false;
                    break;
                }
            }

            // The result is kept on the instance, so ToString reflects the most recent TryEat
            // call.
            this.AtePortion = eres.AtePortion;
            this.AteResult = eres;
            return eres;
        }

        public EatResult AteResult { get; set; }
        public string AtePortion { get; set; }

        public override string ToString()
        {
            // For anything but SQL Server, the date is rewritten as a quoted 'yyyy-MM-dd HH:mm:ss'
            // string. DateTime.Parse reads the month-first literal with the invariant culture and
            // throws on text it cannot read.
            if (Utilities.CurrentSQLExecutionContext != SQLExecutionContext.SQLServer)
            {
                string dateAsString = AtePortion.Replace("#", "");
                return "'" + DateTime.Parse(dateAsString, CultureInfo.InvariantCulture).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) + "'";
            }
            else
            {
                return AtePortion;
            }
        }


        public string Alias
        {
            get
            {
                throw new Exception("Alias not allowed on " + this.GetType().Name);
            }
            set
            {
                throw new Exception("Alias not allowed on " + this.GetType().Name);
            }
        }
    }
}

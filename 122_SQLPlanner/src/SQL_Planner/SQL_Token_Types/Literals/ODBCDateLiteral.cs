/*
 * Eats an ODBC date escape that starts exactly with "{d " and runs through the first closing
 * brace. ToString returns it unchanged for SQL Server and otherwise re-emits it as a quoted
 * yyyy-MM-dd string.
 */
using System;
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Literals
{
    class ODBCDateLiteral : ISQLEater, IArgument, IOperand, IValue
    {
        public EatResult TryEat(String SQLDinner)
        {
            EatResult eres = new EatResult();
            eres.Eater = this;
            eres.AteSomething = false;
            eres.AtePortion = "";

            bool bCheckMoreChars = false;

            // The guard stops Substring from throwing on short input. The prefix match is case
            // sensitive, so "{D " is not recognised.
            if (SQLDinner.Length >= 3)
            {
                if (SQLDinner.Substring(0, 3) == "{d ")
                    bCheckMoreChars = true;
            }

            int i = 0;
            while (bCheckMoreChars == true)
            {
                // Index 0 is skipped and the closing brace is included in the portion. With no
                // closing brace, the rest of the input is eaten.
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
            // The braces, the d marker and the quotes are stripped before parsing. DateTime.Parse
            // is called without a culture, so it reads the text using the current culture and
            // throws on text it cannot parse.
            if (Utilities.CurrentSQLExecutionContext != SQLExecutionContext.SQLServer)
            {
                //{d '2010-02-12'}
                return "'" + DateTime.Parse(AtePortion.Replace("{d", "").Replace("}", "").Replace("'", "").Trim()).ToString("yyyy-MM-dd") + "'";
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

using System;
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Literals
{
    public class NumberLiteral : ISQLEater, IArgument, IOperand, IValue
    {
        public EatResult TryEat(String SQLDinner)
        {
            #region Initialize Eater

            EatResult eres = new EatResult();
            eres.Eater = this;
            eres.AteSomething = false;
            eres.AtePortion = "";
            #endregion

            #region Catch Unknown Char such as '-' in statements like "Select -1"
            int digit = 0;
            int ind = 0;
            bool atenumber = true;
            if (Utilities.LastEaten != null)
            {
                // No number is read right after an unknown character or word. For example, the '-'
                // in "Select -1" stays unknown.
                if (Utilities.LastEaten.GetType() == typeof(SQL_Token_Types.Unknown.UNKNOWNChar))
                    atenumber = false;
                if (Utilities.LastEaten.GetType() == typeof(SQL_Token_Types.Unknown.UNKOWNWord))
                    atenumber = false;
            }
            #endregion

            // Reads digits and dots, but the input must not be empty.
            while (atenumber && (int.TryParse(SQLDinner[ind].ToString(), out digit) ||
                   SQLDinner[ind].ToString() == "."))
            {
                bool passIndexCheck = false;
                // #THIRDPARTYFIX: Teradata Sample Database contains "T30 1"
                // this makes the statement "select TableName 1" to be considered a number.
                // The code block above fixes this, but what if there are weird table names like
                // "T330 1"? The code above will read "T330" as table and "1" as number instead
                // Therefore, the code block below fixes scenarios like SA.1234
                if (SQLDinner[ind].ToString() == ".")
                {
                    // This condition is never true, so a dot is never counted as part of the
                    // number. Digits after it are still eaten.
                    if (ind + 1 > SQLDinner.Length)
                    {
                        if (int.TryParse(SQLDinner[ind + 1].ToString(), out digit))
                        {
                            passIndexCheck = true;
                        }
                    }
                }
                else
                {
                    passIndexCheck = true;
                }

                if (passIndexCheck)
                {
                    eres.AteSomething = true;
                    eres.AtePortion = SQLDinner.Substring(0, ind + 1);
                }
                ind++;
                if (ind >= SQLDinner.Length)
                {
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
            return AtePortion;
        }


        public string Alias
        {
            get;
            set;
        }
    }
}

/*
 * Tokenizer step that eats a number from the start of the remaining SQL and writes it back
 * unchanged as an argument or value.
 */
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Token_Types.Unknown;


namespace SQL_Planner.SQL_Token_Types.Literals
{
    public class NumberLiteral : ISQLEater, IArgument, IValue
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult retVal = new EatResult();

            retVal.Eater = this;

            retVal.AteSomething = false;

            retVal.AtePortion = "";

            int intBuff;

            int idx = 0;

            bool doEat = true;

            // Reads the shared Utilities.LastEaten: if the preceding token was an UNKNOWNChar or
            // UNKOWNWord, nothing is eaten, so digits there stay with the surrounding text.
            if (Utilities.LastEaten != null)
            {
                if (Utilities.LastEaten.GetType() == typeof(UNKNOWNChar))
                {
                    doEat = false;
                }
                if (Utilities.LastEaten.GetType() == typeof(UNKOWNWord))
                {
                    doEat = false;
                }
            }
            // Each accepted digit extends AtePortion up to and including itself, so 123 x yields
            // 123. The loop stops at a character that is neither a digit nor a dot, or at the end
            // of the input.
            while (doEat && (int.TryParse(SQLDinner[idx].ToString(), out intBuff) || SQLDinner[idx].ToString() == "."))
            {
                bool isOk = false;
                if (SQLDinner[idx].ToString() == ".")
                {
                    if ((idx + 1) > SQLDinner.Length)
                    {
                        if (int.TryParse(SQLDinner[idx + 1].ToString(), out intBuff))
                        {
                            isOk = true;
                        }
                    }
                }
                else
                {
                    isOk = true;
                }
                if (isOk)
                {
                    retVal.AteSomething = true;
                    retVal.AtePortion = SQLDinner.Substring(0, idx + 1);
                }

                idx++;
                if (idx >= SQLDinner.Length)
                {
                    break;
                }
            }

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

/*
 * Consumes the first character of any input and always reports success. An empty input makes
 * Substring throw.
 */
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Unknown
{
    // Handles Unknown Linguistics

    class UNKNOWNChar : ISQLEater 
    {
        /// <summary>
        /// After this eater runs, NumberLiteral refuses to match the next token.
        /// </summary>
        public EatResult TryEat(string SQLDinner)
        {
            EatResult eres = new EatResult();
            eres.Eater = this ;
            eres.AteSomething = true;

            eres.AteSomething = true;
            eres.AtePortion =   SQLDinner.Substring(0, 1);
            this.AtePortion = eres.AtePortion;
            this.AteResult = eres;
            return eres;
        }

        public EatResult AteResult { get; set; }
        public string AtePortion { get; set; }
    }
}

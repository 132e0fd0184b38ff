/*
 * Recognises ABS at the start of the remaining SQL text and returns an EatResult. The instance
 * also keeps that result, and it is overwritten on every call, including misses.
 */
using System;
using SQL_Planner;
using SQL_Planner.Interfaces;

namespace Evdavia.UNISQL.SQL_Token_Types.Functions
{
    public class ABS : ISQLEater, IFunction1Arg
    {

        public EatResult TryEat(string SQLDinner)
        {
            EatResult er = new EatResult();
            er.Eater = this;
            er.AteSomething = false;
            er.AtePortion = "";

            // A case-insensitive match on "ABS(", with a length guard so Substring cannot throw.
            // For "abs(x)", AtePortion is "abs", without the bracket.
            if ((SQLDinner.Length >= 4) && String.Compare(SQLDinner.Substring(0, 4), "ABS(", true) == 0)
            {
                er.AteSomething = true;
                er.AtePortion = SQLDinner.Substring(0, 3);
            }
            AtePortion = er.AtePortion;
            AteResult = er;
            return er;
        }
        public EatResult AteResult { get; set; }

        public string AtePortion { get; set; }

        public override string ToString()
        {
            return "ABS";
        }
    }
}

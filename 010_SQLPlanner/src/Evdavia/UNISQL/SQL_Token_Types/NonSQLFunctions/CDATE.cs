/*
 * Recognises CDATE at the start of the remaining SQL text and returns an EatResult. The instance
 * also keeps that result, and ToString renders the token as CONVERT.
 */
using System;
using SQL_Planner;
using SQL_Planner.Interfaces;

namespace Evdavia.UNISQL.SQL_Token_Types.NonSQLFunctions
{
    public class CDATE : ISQLEater, IFunction1Arg
    {

        public EatResult TryEat(string SQLDinner)
        {
            EatResult er = new EatResult();
            er.Eater = this;
            er.AteSomething = false;
            er.AtePortion = "";

            // A case-insensitive match on "CDATE(", guarded by length so Substring cannot throw.
            // For "CDate(s)", AtePortion is "CDate", keeping the input's casing.
            if ((SQLDinner.Length >= 6) && String.Compare(SQLDinner.Substring(0, 6), "CDATE(", true) == 0)
            {
                er.AteSomething = true;
                er.AtePortion = SQLDinner.Substring(0, 5);
            }
            AtePortion = er.AtePortion;
            AteResult = er;
            return er;
        }
        public EatResult AteResult { get; set; }

        public string AtePortion { get; set; }

        public override string ToString()
        {
            return "CONVERT";
        }
    }
}

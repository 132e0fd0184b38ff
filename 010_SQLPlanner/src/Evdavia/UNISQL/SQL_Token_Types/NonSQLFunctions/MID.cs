/*
 * Recognises MID at the start of the remaining SQL text and returns an EatResult. The instance
 * also keeps that result, and ToString renders the token as SUBSTRING.
 */
using System;
using SQL_Planner;
using SQL_Planner.Interfaces;

namespace Evdavia.UNISQL.SQL_Token_Types.NonSQLFunctions
{
    public class MID : ISQLEater, IFunction3Arg
    {

        public EatResult TryEat(string SQLDinner)
        {
            EatResult er = new EatResult();
            er.Eater = this;
            er.AteSomething = false;
            er.AtePortion = "";

            // A case-insensitive match on "MID(", guarded by length. For "mid(s,2,3)", AtePortion
            // is "mid". "MIDDLE(" fails at the fourth character.
            if ((SQLDinner.Length >= 4) && String.Compare(SQLDinner.Substring(0, 4), "MID(", true) == 0)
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
            return "SUBSTRING";
        }
    }
}

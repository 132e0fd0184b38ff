/*
 * Defines the data-type name tokens NVARCHAR, REAL, SMALLINT, TINYINT and VARCHAR, each read from
 * the start of the remaining SQL text. Each TryEat builds an EatResult that defaults to no match,
 * checks the input length, and calls
 * Utilities.IsBeginMatchAndFollowedByWhiteSpaceOrRoundBracketOrComma; on success it records a
 * prefix as long as the keyword. The result and the portion are stored on the instance whether or
 * not anything matched. TryEat never sets Size or HasSize. NVARCHAR and VARCHAR implement
 * IDataType_1Dimension and print a size when HasSize is set.
 */
using Evdavia.UNISQL.SQL_Token_Types.DataTypes;
using Evdavia.UNISQL.SQL_Patterns;

namespace Evdavia.UNISQL.SQL_Token_Types.DataTypes
{
    public class NVARCHAR : SQL_Planner.Interfaces.ISQLEater, Interfaces.IDataType_1Dimension, Interfaces.IDataType
    {
        public int Size { get; set; }

        public bool HasSize { get; set; }


        public SQL_Planner.EatResult TryEat(string SQLDinner)
        {
            SQL_Planner.EatResult eatResult = new SQL_Planner.EatResult();
            eatResult.Eater = this;
            eatResult.AteSomething = false;
            eatResult.AtePortion = "";
            // The length check keeps Substring(0, 8) from throwing on short input. For
            // "NVARCHAR(50)" the eaten portion is "NVARCHAR", and "(50)" is left for other eaters.
            if (SQLDinner.Length >= 8)
            {
                if (SQL_Planner.Utilities.IsBeginMatchAndFollowedByWhiteSpaceOrRoundBracketOrComma("NVARCHAR", SQLDinner))
                {
                    eatResult.AteSomething = true;
                    eatResult.AtePortion = SQLDinner.Substring(0, 8);
                }
            }
            // Stored even when nothing matched, so a failed attempt overwrites any earlier result
            // on this instance.
            this.AtePortion = eatResult.AtePortion;
            this.AteResult = eatResult;
            return eatResult;
        }

        public SQL_Planner.EatResult AteResult { get; set; }

        public string AtePortion { get; set; }

        public override string ToString()
        {
            // With HasSize true and Size 50 this gives "NVARCHAR (50)". With HasSize false, Size
            // is ignored.
            return "NVARCHAR" + (HasSize ? string.Format(" ({0})", Size.ToString()) : "");
        }
    }
    public class REAL : SQL_Planner.Interfaces.ISQLEater, Interfaces.IDataType
    {
        public int Size { get; set; }

        public bool HasSize { get; set; }


        public SQL_Planner.EatResult TryEat(string SQLDinner)
        {
            SQL_Planner.EatResult eatResult = new SQL_Planner.EatResult();
            eatResult.Eater = this;
            eatResult.AteSomething = false;
            eatResult.AtePortion = "";
            // 4 is the length of "REAL", so the prefix below is exactly the keyword.
            if (SQLDinner.Length >= 4)
            {
                if (SQL_Planner.Utilities.IsBeginMatchAndFollowedByWhiteSpaceOrRoundBracketOrComma("REAL", SQLDinner))
                {
                    eatResult.AteSomething = true;
                    eatResult.AtePortion = SQLDinner.Substring(0, 4);
                }
            }
            this.AtePortion = eatResult.AtePortion;
            this.AteResult = eatResult;
            return eatResult;
        }

        public SQL_Planner.EatResult AteResult { get; set; }

        public string AtePortion { get; set; }

        public override string ToString()
        {
            return "REAL";
        }
    }
    public class SMALLINT : SQL_Planner.Interfaces.ISQLEater, Interfaces.IDataType
    {
        public int Size { get; set; }

        public bool HasSize { get; set; }

        public SQL_Planner.EatResult TryEat(string SQLDinner)
        {
            SQL_Planner.EatResult eatResult = new SQL_Planner.EatResult();
            eatResult.Eater = this;
            eatResult.AteSomething = false;
            eatResult.AtePortion = "";
            // 8 is the length of "SMALLINT", so the prefix below is exactly the keyword.
            if (SQLDinner.Length >= 8)
            {
                if (SQL_Planner.Utilities.IsBeginMatchAndFollowedByWhiteSpaceOrRoundBracketOrComma("SMALLINT", SQLDinner))
                {
                    eatResult.AteSomething = true;
                    eatResult.AtePortion = SQLDinner.Substring(0, 8);
                }
            }
            this.AtePortion = eatResult.AtePortion;
            this.AteResult = eatResult;
            return eatResult;
        }

        public SQL_Planner.EatResult AteResult { get; set; }

        public string AtePortion { get; set; }

        public override string ToString()
        {
            return "SMALLINT";
        }
    }
    public class TINYINT : SQL_Planner.Interfaces.ISQLEater, Interfaces.IDataType
    {
        public int Size { get; set; }

        public bool HasSize { get; set; }

        public SQL_Planner.EatResult TryEat(string SQLDinner)
        {
            SQL_Planner.EatResult eatResult = new SQL_Planner.EatResult();
            eatResult.Eater = this;
            eatResult.AteSomething = false;
            eatResult.AtePortion = "";
            // 7 is the length of "TINYINT", so the prefix below is exactly the keyword.
            if (SQLDinner.Length >= 7)
            {
                if (SQL_Planner.Utilities.IsBeginMatchAndFollowedByWhiteSpaceOrRoundBracketOrComma("TINYINT", SQLDinner))
                {
                    eatResult.AteSomething = true;
                    eatResult.AtePortion = SQLDinner.Substring(0, 7);
                }
            }
            this.AtePortion = eatResult.AtePortion;
            this.AteResult = eatResult;
            return eatResult;
        }

        public SQL_Planner.EatResult AteResult { get; set; }

        public string AtePortion { get; set; }

        public override string ToString()
        {
            return "TINYINT";
        }

    }
    public class VARCHAR : SQL_Planner.Interfaces.ISQLEater, Interfaces.IDataType_1Dimension, Interfaces.IDataType
    {
        public int Size { get; set; }

        public bool HasSize { get; set; }


        public SQL_Planner.EatResult TryEat(string SQLDinner)
        {
            SQL_Planner.EatResult eatResult = new SQL_Planner.EatResult();
            eatResult.Eater = this;
            eatResult.AteSomething = false;
            eatResult.AtePortion = "";
            // 7 is the length of "VARCHAR". For "VARCHAR (20)" the eaten portion is "VARCHAR".
            if (SQLDinner.Length >= 7)
            {
                if (SQL_Planner.Utilities.IsBeginMatchAndFollowedByWhiteSpaceOrRoundBracketOrComma("VARCHAR", SQLDinner))
                {
                    eatResult.AteSomething = true;
                    eatResult.AtePortion = SQLDinner.Substring(0, 7);
                }
            }
            // Stored even when nothing matched, so a failed attempt overwrites any earlier result
            // on this instance.
            this.AtePortion = eatResult.AtePortion;
            this.AteResult = eatResult;
            return eatResult;
        }

        public SQL_Planner.EatResult AteResult { get; set; }

        public string AtePortion { get; set; }

        public override string ToString()
        {
            return "NVARCHAR" + (HasSize ? string.Format(" ({0})", Size.ToString()) : "");
        }
    }
}

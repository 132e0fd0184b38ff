/*
 * Holds a table name and a field name as a token. It cannot parse text itself, since TryEat always
 * throws.
 */
using System;
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Database
{
    class FIELD : ISQLEater
    {
        public string TableName { get; set; }
        public string FieldName { get; set; }

        public string AtePortion { get; set; }
        public EatResult AteResult { get; set; }
        public EatResult TryEat(String SQLDinner)
        {
            throw new Exception("I cannot eat SQL statements directly");
        }
    }
}

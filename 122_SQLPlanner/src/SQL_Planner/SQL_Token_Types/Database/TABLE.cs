using System;
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Database
{
    /// <summary>
    /// Holds a table name only, and TryEat always throws.
    /// </summary>
    class TABLE : ISQLEater
    {
        public string TableName { get; set; }

        public string AtePortion { get; set; }
        public EatResult AteResult { get; set; }
        public EatResult TryEat(String SQLDinner)
        {
            // Cannot do this, this is handled in TABLESPECIFIER instead
            throw new Exception("I cannot eat SQL statements directly");
        }
    }
}

using System;
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Token_Types.Database
{
    // Represents a TABLE, with respect to a SELECT-Statement.
    //
    // Note: Each FIELD holds reference to its TABLE, if it has one.
    // Note: Each TABLE holds a list of its FIELD's
    class TABLE : ISQLEater
    {
        // Properties

        public string TableName { get; set; }

        /// <summary>
        /// This is a value holder filled in elsewhere. Calling TryEat on it always throws.
        /// </summary>
        public string AtePortion { get; set; }

        public EatResult AteResult { get; set; }

        public EatResult TryEat(string SQLDinner)
        {
            throw new System.Exception("I cannot eat SQL statements directly");
        }
    }
}

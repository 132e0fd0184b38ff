/*
 * Holds a table reference (optional connection ID, table name and alias) as filled in by
 * FIRSTTABLE. Every eater member, AtePortion and FieldsInvolved included, throws, so it serves
 * only as a value holder and any code calling those members on it gets an exception.
 */
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Token_Types;
using SQL_Planner.SQL_Token_Types.Unknown;
using System;
using System.Collections.Generic;

namespace SQL_Planner.SQL_Patterns.DatabasePatterns
{
    public class TABLESPECIFIER : ISQLPatternEater
    {
        public string ConnectionID {get;set;}
        public string AliasName { get; set; }
        public string TableName { get; set; }

        public List<ISQLEater> AtePortion { get => throw new NotSupportedException(); set => throw new NotSupportedException(); }

        public PatternEatResult TryEat(List<ISQLEater> sqlParts)
        {
            throw new Exception("I can't eat patterns directly");
        }

        public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
        {
            throw new NotSupportedException();
        }

        public List<TABLEFIELDSPECIFIER> FieldsInvolved {get {
                throw new NotSupportedException();
            } set { throw new NotSupportedException(); }}
    }
}

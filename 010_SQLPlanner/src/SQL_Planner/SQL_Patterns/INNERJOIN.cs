/*
 * Inner join pattern whose parsing, rendering and field listing all go through modJOIN with the
 * join kind "INNER". The class itself only holds the resulting table, conditions and parts.
 */
using System;
using System.Collections.Generic;

using SQL_Planner.SQL_Token_Types;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns.DatabasePatterns;


namespace SQL_Planner.SQL_Patterns
{
    class INNERJOIN : IJOIN, ISQLPatternEater
    {

        public INNERJOIN()
        {
            this.ConsumedParts = new List<object>();
            this.Parts = new List<object>();
        }

        public TABLESPECIFIER Table { get; set; }
        public CONDITIONCONTAINER JoinConditionContainer { get; set; }
        public List<CONDITION> JoinConditions { get; set; }
        public List<object> Parts { get; set; }
        public List<object> ConsumedParts { get; set; }
        public List<ISQLEater> AtePortion { get; set; }

        public PatternEatResult TryEat(List<ISQLEater> sqlParts)
        {
            return modJOIN.TryEat(this, "INNER", sqlParts);
        }

        public override string ToString()
        {
            return this.ToString(null);
        }
        public string ToString(Utilities.Renamer renamer)
        {
            return modJOIN.ToString(this, renamer);
        }

        public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
        {

            modJOIN.TryGetJoin(this, "INNER", tokensOrPatterns, leftNeighbour, itsp);

            // Returns Parts as modJOIN.TryGetJoin leaves it; the constructor's empty list remains
            // if that call neither replaces nor fills it.
            return this.Parts; 
        }
        /// <summary>
        /// Implemented explicitly, so FieldsInvolved is reachable only through an ISQLPatternEater
        /// reference; the setter always throws.
        /// </summary>
        List<SQL_Patterns.DatabasePatterns.TABLEFIELDSPECIFIER> ISQLPatternEater.FieldsInvolved {
            get { return modJOIN.FieldsInvolved(this); } 
            set { throw new NotSupportedException(); } }
    }
}

/*
 * Left join pattern that passes parsing, rendering and field listing to modJOIN with the join kind
 * "LEFT". It keeps the table, join conditions and parts that result, and it also carries LHS and
 * RHS column properties.
 */
using System;
using System.Collections.Generic;
using SQL_Planner.SQL_Token_Types;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns.DatabasePatterns;

namespace SQL_Planner.SQL_Patterns
{
    class LEFTJOIN : IJOIN, ISQLPatternEater
    {

        public LEFTJOIN()
        {
            this.ConsumedParts = new List<object>();
            this.Parts = new List<object>();
        }
        public TABLESPECIFIER Table { get; set; }
        public TABLEFIELDSPECIFIER LHS { get; set; }
        public TABLEFIELDSPECIFIER RHS { get; set; }
        public CONDITIONCONTAINER JoinConditionContainer { get; set; }
        public List<CONDITION> JoinConditions { get; set; }
        public List<object> Parts { get; set; }
        public List<object> ConsumedParts { get; set; }
        public List<ISQLEater> AtePortion { get; set; }

        public PatternEatResult TryEat(List<ISQLEater> sqlParts)
        {
            return modJOIN.TryEat(this, "LEFT", sqlParts);            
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
            // The returned list is whatever modJOIN.TryGetJoin leaves in Parts, starting from the
            // empty list set by the constructor.
            modJOIN.TryGetJoin(this, "LEFT", tokensOrPatterns, leftNeighbour, itsp);
            return this.Parts;
        }

        /// <summary>
        /// Explicit implementation: FieldsInvolved is visible only through ISQLPatternEater, and
        /// setting it always throws.
        /// </summary>
        List<SQL_Patterns.DatabasePatterns.TABLEFIELDSPECIFIER> ISQLPatternEater.FieldsInvolved {
            get { return modJOIN.FieldsInvolved(this); }
            set { throw new NotSupportedException(); }
        }
    }
}

/*
 * Defines FULLJOIN and RIGHTJOIN, two join patterns that hold the joined table and its join
 * conditions. All matching, printing and field gathering is handed to the shared modJOIN helpers.
 * Each class passes its own kind string, "FULL" or "RIGHT", and its own instance to those helpers.
 * Both constructors start Parts and ConsumedParts as empty lists, so those lists are never null
 * when the helpers or callers read them.
 */
using System;
using System.Collections.Generic;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using SQL_Planner.SQL_Token_Types.Keywords;
using static SQL_Planner.Utilities;

namespace SQL_Planner.SQL_Patterns
{
    #region FULLJOIN

    class FULLJOIN : IJOIN, ISQLPatternEater
    {
        public FULLJOIN()
        {
            this.ConsumedParts = new List<object>();
            this.Parts = new List<object>();
        }

        public TABLESPECIFIER Table { get; set; }

        public CONDITIONCONTAINER JoinConditionContainer { get; set; }

        public List<CONDITION> JoinConditions { get; set; }

        #region ISQLPatternEater Members

        public List<object> Parts { get; set; }

        public List<object> ConsumedParts { get; set; }

        public List<ISQLEater> AtePortion{get;set;}

        /// <summary>
        /// Pattern matching over eater lists is done entirely by modJOIN.TryEat, with "FULL"
        /// picking the join kind.
        /// </summary>
        public PatternEatResult TryEat(List<ISQLEater> sqlParts)
        {
            return modJOIN.TryEat(this, "FULL", sqlParts);
        }

        public override string ToString()
        {
            return this.ToString(null);
        }

        public string ToString(Renamer renamer)
        {
            return modJOIN.ToString(this,renamer);
        }

        #endregion 

        /// <summary>
        /// The value returned by TryGetJoin is ignored. The caller receives whatever this.Parts
        /// holds after the call, so a match is reported only if the helper fills Parts on this
        /// instance.
        /// </summary>
        public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
        {
            modJOIN.TryGetJoin(this, "FULL", tokensOrPatterns, leftNeighbour, itsp);

            return this.Parts;
        }

        /// <summary>
        /// This is an explicit interface implementation, so the property is reachable only through
        /// an ISQLPatternEater reference. The field list comes from modJOIN, and assigning it
        /// throws.
        /// </summary>
        List<TABLEFIELDSPECIFIER> ISQLPatternEater.FieldsInvolved
        {
            get
            {
                return modJOIN.FieldsInvolved(this);
            }
            set
            {
                throw new NotImplementedException();
            }
        }

    }

    #endregion

    #region RIGHTJOIN

    /// <summary>
    /// Mirrors FULLJOIN, but passes "RIGHT" to every modJOIN call. It also declares LHS and RHS
    /// field properties.
    /// </summary>
    class RIGHTJOIN : IJOIN, ISQLPatternEater
    {
        public RIGHTJOIN()
        {
            this.ConsumedParts = new List<object>();
            this.Parts = new List<object>();
        }

        public TABLESPECIFIER Table { get; set; }

        public TABLEFIELDSPECIFIER LHS { get; set; }

        public TABLEFIELDSPECIFIER RHS { get; set; }

        public CONDITIONCONTAINER JoinConditionContainer { get; set; }

        public List<CONDITION> JoinConditions { get; set; }

        #region ISQLPatternEater Members

        public List<object> Parts { get; set; }

        public List<object> ConsumedParts { get; set; }

        public List<ISQLEater> AtePortion{get;set;}

        public PatternEatResult TryEat(List<ISQLEater> sqlParts)
        {
            return modJOIN.TryEat(this, "RIGHT", sqlParts);
        }

        public override string ToString()
        {
            return this.ToString(null);
        }

        public string ToString(Renamer renamer)
        {
            return modJOIN.ToString(this,renamer);
        }

        /// <summary>
        /// As in FULLJOIN, the result is this.Parts after TryGetJoin runs, not the helper's return
        /// value.
        /// </summary>
        public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
        {
            modJOIN.TryGetJoin(this, "RIGHT", tokensOrPatterns, leftNeighbour, itsp);

            return this.Parts;
        }

        #endregion

        List<TABLEFIELDSPECIFIER> ISQLPatternEater.FieldsInvolved
        {
            get
            {
                return modJOIN.FieldsInvolved(this);
            }
            set
            {
                throw new NotImplementedException();
            }
        }
    }

    #endregion 
}

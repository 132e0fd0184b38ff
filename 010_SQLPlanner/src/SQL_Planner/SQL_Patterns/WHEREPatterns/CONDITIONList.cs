/*
 * Keeps a private list of conditions, each paired with an ANDOR value in a CONDITIONListItem.
 * Every ISQLPatternEater member except AtePortion throws, so an instance cannot act as an eater.
 */
using System;
using System.Collections.Generic;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using SQL_Planner.SQL_Token_Types;

namespace SQL_Planner.SQL_Patterns.WHEREPatterns
{
    class CONDITIONList : ISQLPatternEater
    {
        private List<CONDITIONListItem> mlstConditions;
        public List<ISQLEater> AtePortion { get; set; }

        public CONDITIONList()
        {
            this.mlstConditions = new List<CONDITIONListItem>();
        }

        public PatternEatResult TryEat(List<ISQLEater> sqlParts)
        {
            throw new NotSupportedException();
        }

        public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
        {
            throw new NotSupportedException();
        }

        public List<TABLEFIELDSPECIFIER> FieldsInvolved {get {
                throw new NotSupportedException();
            } set { throw new NotSupportedException(); }}

    }

    class CONDITIONListItem 
    {
        
        /// <summary>
        /// Typed as object, so any token or value can be stored here.
        /// </summary>
        public object ANDOR { get; set; }
        public CONDITION Condition { get; set; }
    }
}

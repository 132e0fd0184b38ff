using System;
using System.Collections.Generic;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns.DatabasePatterns;

namespace SQL_Planner.Interfaces
{
    public interface IJOIN : ISQLPatternEater
    {
        SQL_Patterns.CONDITIONCONTAINER JoinConditionContainer { get; set; }
        List<SQL_Patterns.CONDITION> JoinConditions { get; set; }
        SQL_Patterns.DatabasePatterns.TABLESPECIFIER Table { get; set; }
        List<Object> ConsumedParts { get; set; }
        List<Object> Parts { get; set; }
    }
    public interface IOperand
    {
        String Alias { get; set; }
    }
    /// <summary>
    /// Token-level eater: it consumes text from the SQL string and records what it took.
    /// </summary>
    public interface ISQLEater
    {
        /// <summary>
        /// Any token class implementing this Interface has to have these
        /// </summary>
        string AtePortion { get; set; }
        EatResult AteResult { get; set; }
        EatResult TryEat(string SQLDinner);
    }

    /// <summary>
    /// Pattern-level eater: it builds patterns from tokens or from other patterns.
    /// </summary>
    public interface ISQLPatternEater
    {
        /// <summary>
        /// Any pattern implementing this Interface has to have this field, signifying what it ATE
        /// </summary>
        List<ISQLEater> AtePortion { get; set; }
        PatternEatResult TryEat(List<ISQLEater> sqlParts);

        //Parts e.g. [PatterForA, PatternForTheFunction, PatternForB] - filled and assigned ONLY by TryEatMixed
        List<Object> TryEatMixed(List<Object> tokensOrPatterns, Object leftNeighbour, int startFromTokenPos);

        //Get all fields involved with tables and aliases - for COUNT() grouping purposes, for example...
        List<TABLEFIELDSPECIFIER> FieldsInvolved { set; get; }
    }
}

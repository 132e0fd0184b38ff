/*
 * Pattern eaters for SELECT-list pieces: number and string literal fields, TABLENAME.*, DISTINCT
 * and TOP n. TryEatMixed inspects a mixed list of tokens and patterns at index itsp. It returns
 * the items it matched, and an empty list means no match. It also appends them to the instance's
 * ConsumedParts and records the parsed value. DISTINCT and TOP_N also implement TryEat, which
 * matches from the start of a list of ISQLEater and splits it into a PatternEatResult. ToString
 * renders the SQL text back, and where a Renamer is accepted, it replaces the default text
 * entirely.
 */
#region

using System;
using System.Collections.Generic;
using Evdavia.UNISQL.Interfaces;
using Evdavia.UNISQL.SQL_Token_Types.Database;
using SQL_Planner;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using SQL_Planner.SQL_Token_Types.Literals;
using SQL_Planner.SQL_Token_Types.Unknown;
using static SQL_Planner.Utilities;

#endregion

namespace Evdavia.UNISQL.SQL_Patterns.SELECTPatterns;

/// <summary>
/// Matches one number literal used as a SELECT field and keeps its text for rendering.
/// </summary>
public class NumberLiteralField : ISQLPatternEater, ILiteralSELECTField
{
    public string StringLiteralText { get; set; }

    #region ILiteralSELECTField Members

    public List<object>? ConsumedParts { get; set; }

    #endregion

    #region ISQLPatternEater Members

    public List<object>? Parts { get; set; }

    #endregion

    public NumberLiteralField()
    {
        ConsumedParts = new List<object>();
    }

    #region ILiteralSELECTField Members

    public string Alias { get; set; }

    #endregion

    #region ISQLAtom Members

    public List<ISQLEater> AtePortion { get; set; }

    public PatternEatResult TryEat(List<ISQLEater> sqlParts)
    {
        throw new NotImplementedException();
    }

    public override string ToString()
    {
        return StringLiteralText;
    }

    #endregion

    #region ISQLPatternEater Members

    public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
    {
        var consumed = new List<object>();
        // GetType equality means only an exact NumberLiteral matches, not a subtype. The left
        // neighbour must be whitespace or a comma, and a null neighbour never matches. The Count
        // check only rules out an empty list, so callers must pass an itsp below Count.
        if (tokensOrPatterns.Count >= 1 && tokensOrPatterns[itsp].GetType() == typeof(NumberLiteral) &&
            leftNeighbour != null)
            if (leftNeighbour.GetType() == typeof(WhiteSpaceSequence) || leftNeighbour.GetType() == typeof(Comma))
            {
                ConsumedParts.Add(tokensOrPatterns[itsp]);
                consumed.Add(tokensOrPatterns[itsp]);
                // The token's text is kept verbatim, so ToString returns it unchanged, e.g. 42.
                StringLiteralText = (tokensOrPatterns[itsp] as NumberLiteral).AtePortion;
            }

        return consumed;
    }

    #endregion

    #region ISQLPatternEater Members

    public List<TABLEFIELDSPECIFIER> FieldsInvolved
    {
        // Each read builds a new empty list, so anything added to it is lost on the next read.
        get => new List<TABLEFIELDSPECIFIER>();
        set => throw new NotImplementedException();
    }

    #endregion
}

/// <summary>
/// Same matching rules as NumberLiteralField, but for a single-quoted string token.
/// </summary>
public class StringLiteralField : ISQLPatternEater, ILiteralSELECTField
{
    public string StringLiteralText { get; set; }

    #region ILiteralSELECTField Members

    public List<object>? ConsumedParts { get; set; }

    #endregion

    #region ISQLPatternEater Members

    public List<object>? Parts { get; set; }

    #endregion

    public StringLiteralField()
    {
        ConsumedParts = new List<object>();
    }

    #region ILiteralSELECTField Members

    public string Alias { get; set; }

    #endregion

    #region ISQLAtom Members

    public List<ISQLEater> AtePortion { get; set; }

    public PatternEatResult TryEat(List<ISQLEater> sqlParts)
    {
        throw new NotImplementedException();
    }

    public override string ToString()
    {
        return StringLiteralText;
    }

    #endregion

    #region ISQLPatternEater Members

    public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
    {
        var consumed = new List<object>();
        if (tokensOrPatterns.Count >= 1 && tokensOrPatterns[itsp].GetType() == typeof(SingleQuoteStringLiteral) &&
            leftNeighbour != null)
            if (leftNeighbour.GetType() == typeof(WhiteSpaceSequence) || leftNeighbour.GetType() == typeof(Comma))
            {
                ConsumedParts.Add(tokensOrPatterns[itsp]);
                consumed.Add(tokensOrPatterns[itsp]);
                // StringLiteralText holds whatever the token ate; it is null until a match, and
                // ToString returns it as is.
                StringLiteralText = (tokensOrPatterns[itsp] as SingleQuoteStringLiteral).AtePortion;
            }

        return consumed;
    }

    #endregion

    #region ISQLPatternEater Members

    public List<TABLEFIELDSPECIFIER> FieldsInvolved
    {
        get => new List<TABLEFIELDSPECIFIER>();
        set => throw new NotImplementedException();
    }

    #endregion
}

/// <summary>
///     Class to hold TABLENAME.* for asterisk.
/// </summary>
public class ALLTABLEFIELDS : ISQLPatternEater
{
    /// <summary>
    /// Null until a successful TryEatMixed; rendering before that yields "".* because a null string
    /// concatenates as empty.
    /// </summary>
    public string TableName { get; set; }

    public ALLTABLEFIELDS()
    {
        ConsumedParts = new List<object>();
    }

    #region ISQLPatternEater Members

    public List<object>? ConsumedParts { get; set; }

    #endregion

    #region ISQLPatternEater Members

    public List<object>? Parts { get; set; }

    #endregion

    #region ISQLAtom Members

    public List<ISQLEater> AtePortion { get; set; }

    public PatternEatResult TryEat(List<ISQLEater> sqlParts)
    {
        throw new NotImplementedException();
    }

    public override string ToString()
    {
        return ToString(null);
    }

    /// <summary>
    /// A non-null renamer decides the whole output. Otherwise the name is double-quoted, e.g.
    /// TableName orders renders as "orders".*.
    /// </summary>
    public string ToString(Renamer renamer)
    {
        if (renamer != null)
            return renamer(this);
        return "\"" + TableName + "\".*";
    }

    #endregion

    public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
    {
        var consumed = new List<object>();
        // Needs three items from itsp onward: an UNKOWNWord, a Period and a STAR, adjacent with
        // nothing between. The bounds check counts from itsp, so the indexing stays in range.
        // leftNeighbour is not consulted here.
        if (tokensOrPatterns.Count - itsp >= 3 && tokensOrPatterns[itsp].GetType() == typeof(UNKOWNWord) &&
            tokensOrPatterns[itsp + 1].GetType() == typeof(Period) &&
            tokensOrPatterns[itsp + 2].GetType() == typeof(STAR))
        {
            ConsumedParts.Add(tokensOrPatterns[itsp]);
            ConsumedParts.Add(tokensOrPatterns[itsp + 1]);
            ConsumedParts.Add(tokensOrPatterns[itsp + 2]);
            consumed.Add(tokensOrPatterns[itsp]);
            consumed.Add(tokensOrPatterns[itsp + 1]);
            consumed.Add(tokensOrPatterns[itsp + 2]);
            // For tokens orders . * this sets TableName to orders, and all three items are
            // returned.
            TableName = (tokensOrPatterns[itsp] as UNKOWNWord).AtePortion;
        }

        return consumed;
    }

    #region ISQLPatternEater Members

    /// <summary>
    /// A plain property that stays null unless assigned, unlike the siblings' getters, which build
    /// a new empty list.
    /// </summary>
    public List<TABLEFIELDSPECIFIER> FieldsInvolved { get; set; }

    #endregion
}

/// <summary>
/// Recognises the DISTINCT keyword, through either TryEat or TryEatMixed.
/// </summary>
public class DISTINCT : ISQLPatternEater
{
    #region ISQLPatternEater Members

    public List<object>? Parts { get; set; }

    #endregion

    public DISTINCT()
    {
        ConsumedParts = new List<object>();
    }

    #region ISQLAtom Members

    public List<ISQLEater> AtePortion { get; set; }

    /// <summary>
    /// Matching is tried only at the front of sqlParts. On no match, AteSomething stays false and
    /// the three result lists stay empty.
    /// </summary>
    public PatternEatResult TryEat(List<ISQLEater> sqlParts)
    {
        var result = new PatternEatResult();
        result.AteSomething = false;
        result.AtePortion = new List<ISQLEater>();
        result.OriginalBeforEat = new List<ISQLEater>();
        result.PatternEater = this;
        result.Remaining = new List<ISQLEater>();

        // The keyword type is fully qualified because a bare DISTINCT here would resolve to this
        // enclosing class.
        var casepattern = new[] { typeof(SQL_Token_Types.Keywords.DISTINCT) };
        if (Utilities.DoesSQLPatternMatch(casepattern, sqlParts))
        {
            result.AteSomething = true;

            int i;
            for (i = 0; i < casepattern.Length; ++i) result.AtePortion.Add(sqlParts[i]);


            // Remaining gets everything after the keyword, e.g. DISTINCT a , b gives Remaining a ,
            // b, while OriginalBeforEat keeps the full input.
            for (i = casepattern.Length; i < sqlParts.Count; ++i) result.Remaining.Add(sqlParts[i]);


            for (i = 0; i < sqlParts.Count; ++i) result.OriginalBeforEat.Add(sqlParts[i]);

            // Only a match updates the instance's AtePortion, so a failed call leaves it as it
            // was.
            AtePortion = result.AtePortion;
        }

        return result;
    }

    public override string ToString()
    {
        return ToString(null);
    }

    public string ToString(Renamer renamer)
    {
        if (renamer != null)
            return renamer(this);
        return "DISTINCT ";
    }

    public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
    {
        var consumed = new List<object>();
        // Unlike the literal fields, no left-neighbour check applies here.
        if (tokensOrPatterns.Count >= 1 && tokensOrPatterns[itsp].GetType() == typeof(SQL_Token_Types.Keywords.DISTINCT))
        {
            ConsumedParts.Add(tokensOrPatterns[itsp]);
            consumed.Add(tokensOrPatterns[itsp]);
        }

        return consumed;
    }

    #endregion

    #region ISQLPatternEater Members

    public List<object>? ConsumedParts { get; set; }

    public List<TABLEFIELDSPECIFIER> FieldsInvolved
    {
        get => new List<TABLEFIELDSPECIFIER>();
        set => throw new NotImplementedException();
    }

    #endregion
}

/// <summary>
/// Recognises TOP followed by a row count and keeps the count as an int.
/// </summary>
public class TOP_N : ISQLPatternEater
{
    #region ISQLPatternEater Members

    public List<object>? Parts { get; set; }

    #endregion

    public TOP_N()
    {
        ConsumedParts = new List<object>();
    }

    /// <summary>
    /// Stays 0 until a match succeeds.
    /// </summary>
    public int NumberOfRows { get; set; }

    #region ISQLAtom Members

    public List<ISQLEater>? AtePortion { get; set; }

    public PatternEatResult TryEat(List<ISQLEater> sqlParts)
    {
        var result = new PatternEatResult();
        result.AteSomething = false;
        result.AtePortion = new List<ISQLEater>();
        result.OriginalBeforEat = new List<ISQLEater>();
        result.PatternEater = this;
        result.Remaining = new List<ISQLEater>();

        var casepattern = new[] { typeof(SQL_Token_Types.Keywords.TOP), typeof(NumberLiteral) };
        if (Utilities.DoesSQLPatternMatch(casepattern, sqlParts))
        {
            result.AteSomething = true;


            // sqlParts[1] is the NumberLiteral from the pattern. int.Parse throws on text that is
            // not a plain Int32, e.g. 10.5, or on a value above 2147483647.
            NumberOfRows = int.Parse(sqlParts[1].AtePortion);

            int i;
            for (i = 0; i < casepattern.Length; ++i) result.AtePortion.Add(sqlParts[i]);


            for (i = casepattern.Length; i < sqlParts.Count; ++i) result.Remaining.Add(sqlParts[i]);


            for (i = 0; i < sqlParts.Count; ++i) result.OriginalBeforEat.Add(sqlParts[i]);

            AtePortion = result.AtePortion;
        }

        return result;
    }

    public override string ToString()
    {
        return ToString(null);
    }

    public string ToString(Renamer renamer)
    {
        if (renamer != null)
            return renamer(this);
        // No trailing space is added, unlike DISTINCT, e.g. TOP 10.
        return "TOP " + NumberOfRows;
    }

    public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
    {
        var consumed = new List<object>();
        // The mixed path requires exactly one whitespace item between TOP and the number. For TOP,
        // ' ', 10 this sets NumberOfRows to 10.
        if (tokensOrPatterns.Count - itsp >= 3 && tokensOrPatterns[itsp].GetType() == typeof(SQL_Token_Types.Keywords.TOP) &&
            tokensOrPatterns[itsp + 1].GetType() == typeof(WhiteSpaceSequence) &&
            tokensOrPatterns[itsp + 2].GetType() == typeof(NumberLiteral))
        {
            ConsumedParts.Add(tokensOrPatterns[itsp]);
            ConsumedParts.Add(tokensOrPatterns[itsp + 1]);
            ConsumedParts.Add(tokensOrPatterns[itsp + 2]);
            // The whitespace goes into ConsumedParts but not into the returned list, so consumed
            // holds two items although three positions matched.
            consumed.Add(tokensOrPatterns[itsp]);
            consumed.Add(tokensOrPatterns[itsp + 2]);
            NumberOfRows = int.Parse((tokensOrPatterns[itsp + 2] as NumberLiteral).AtePortion);
        }

        return consumed;
    }

    #endregion

    #region ISQLPatternEater Members

    public List<object>? ConsumedParts { get; set; }

    public List<TABLEFIELDSPECIFIER> FieldsInvolved
    {
        get => new List<TABLEFIELDSPECIFIER>();
        set => throw new NotImplementedException();
    }

    #endregion
}

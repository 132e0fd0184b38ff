/*
 * Turns a piece of SQL text into a list of ISQLEater tokens in three passes. The first pass offers
 * the front of the remaining text to an ordered list of template eaters and takes the first one
 * that eats something. Characters that no template accepts are gathered into UNKOWNWord tokens.
 * The second pass merges whitespace runs into WhiteSpaceSequence tokens and turns square-bracket
 * and double-quote literals into plain words. The third pass re-tags the first argument of
 * DATEPART and DATEADD calls when the matching argument eater accepts it.
 */
using System;
using System.Collections.Generic;
using SQL_Planner.Interfaces;
using System.Windows.Forms;
using SQL_Planner.SQL_Token_Types.Keywords;
using Evdavia.UNISQL.SQL_Token_Types.Keywords;
using SQL_Planner.SQL_Token_Types.Unknown;
using SQL_Planner.SQL_Token_Types.Literals;
using SQL_Planner.SQL_Token_Types.Database;
using Evdavia.UNISQL.SQL_Token_Types.Database;
using Evdavia.UNISQL.SQL_Token_Types.DataTypes;
using Evdavia.UNISQL.SQL_Token_Types.Functions;
using Evdavia.UNISQL.SQL_Token_Types.NonSQLFunctions;
using SQL_Planner.SQL_Token_Types.Aggregate_Functions;

namespace SQL_Planner
{
    class TokenScanner
    {
        /// <summary>
        /// Returns the third-pass list. Each call builds its own template list, so calls share no
        /// eater instances; the only state they share is Utilities.LastEaten.
        /// </summary>
        public List<ISQLEater> Parse(string FROMClause)
        {
            // Raw tokens from the character scan, in text order.
            List<ISQLEater> tokensFound = new List<ISQLEater>();


            // Second-pass output: whitespace runs merged and bracketed or double-quoted names
            // unwrapped.
            List<ISQLEater> tokensFound2 = new List<ISQLEater>();
            bool profile = false;
            // Order is priority: the scan stops at the first template whose TryEat eats something,
            // so an earlier entry wins over a later one for the same text. For example, the LEFT
            // keyword is tried before LEFTFn, and all keywords before Operator and the literals. A
            // matching entry is itself added to the result, which is why its slot is refilled
            // afterwards.
            List<ISQLEater> SQLCOMPONENT_TEMPLATES = new List<ISQLEater>() { 
                new WhiteSpace(),new Comma(), new Comparator(), new OpenRoundBracket(), new CloseRoundBracket(), new Period(),
                new SELECT(),new Evdavia.UNISQL.SQL_Token_Types.Keywords.TOP(),new Evdavia.UNISQL.SQL_Token_Types.Keywords.DISTINCT(),new Evdavia.UNISQL.SQL_Token_Types.Database.STAR(),new FROM(),
                new WHERE(),new SQL_Planner.SQL_Token_Types.Keywords.GROUP(),new SQL_Planner.SQL_Token_Types.Keywords.BY(),new SQL_Planner.SQL_Token_Types.Keywords.HAVING(),
                new SQL_Planner.SQL_Token_Types.Keywords.ORDER(),new SQL_Planner.SQL_Token_Types.Keywords.ASC(),new SQL_Planner.SQL_Token_Types.Keywords.DESC(),new SQL_Planner.SQL_Token_Types.Keywords.AND(),new SQL_Planner.SQL_Token_Types.Keywords.OR(),
                new SQL_Planner.SQL_Token_Types.Keywords.FULL(),new SQL_Planner.SQL_Token_Types.Keywords.INNER(),new SQL_Planner.SQL_Token_Types.Keywords.OUTER(),new SQL_Planner.SQL_Token_Types.Keywords.LEFT(),new SQL_Planner.SQL_Token_Types.Keywords.RIGHT(),new SQL_Planner.SQL_Token_Types.Keywords.JOIN(),
                new SQL_Planner.SQL_Token_Types.Keywords.ON(),new SQL_Planner.SQL_Token_Types.Keywords.AS(),
                new SQL_Planner.SQL_Token_Types.Keywords.CASE(),new SQL_Planner.SQL_Token_Types.Keywords.WHEN(),
                new SQL_Planner.SQL_Token_Types.Keywords.THEN(), new SQL_Planner.SQL_Token_Types.Keywords.ELSE(),
                new SQL_Planner.SQL_Token_Types.Keywords.END(),
                new SUM(), new AVG(), new MIN(), new MAX(), new COUNT(), new SUBSTRING(),new CONCAT(),
                new COALESCE(),new ISNULL(),new LOWER(), new UPPER(),new LTRIM(),new RTRIM(),new TOLONG(),new TOSTRING(),new TODECIMAL(),new DATEPART(),
                                    new DATEADD(),new ABS(),new SIGN(),new CAST(),new YEAR(),new MONTH(),new DAY(),new GETDATE(),new ROUND(),new LEN(),new CHARINDEX(),new PATINDEX(),new REPLACE(),
                                    new CBOOL(),new CDATE(),new CINT(),new CLNG(),new CSTR(),new IIF(),new LCASE(),new LEFTFn(),new MID(),new NOW(),new RIGHTFn(),new UCASE(),new INSTR(),
                new BIGINT(),new BIT(),new CHAR(),new Evdavia.UNISQL.SQL_Token_Types.DataTypes.DATETIME(),new DECIMAL(),new FLOAT(),new INT(),new MONEY(),new NCHAR(),new NUMERIC(),new NVARCHAR(),new REAL(),new SMALLINT(),new TINYINT(),new VARCHAR(),
                new Operator(),

                new NumberLiteral(),new SQL_Planner.SQL_Token_Types.Literals.SingleQuoteStringLiteral("''"), new SQL_Planner.SQL_Token_Types.Literals.DoubleQuoteStringLiteral(""), new SquareBracketStringLiteral(),new ODBCDateLiteral(),new ODBCTimestampLiteral(),new ACCESSDateLiteral(),
                new NULL()
            };

            List<KeyValuePair<Type, double>> Times = new List<KeyValuePair<Type, double>>();
            System.Diagnostics.Stopwatch t = new System.Diagnostics.Stopwatch();
            if (profile)
            {
                t = new System.Diagnostics.Stopwatch();
                foreach (ISQLEater eater in SQLCOMPONENT_TEMPLATES)
                {
                    Times.Add(new KeyValuePair<Type, double>(eater.GetType(), 0));
                }
            }
            // The text is scanned with one extra space after it, so the last word is followed by a
            // character just as the earlier ones are.
            string remainingString = FROMClause + " ";
            // The open word collecting unmatched characters; it is set back to null after every
            // match so that the next unmatched character starts a new word.
            UNKOWNWord working = null;
            // Offset into the scanned text of everything consumed so far, whether by templates or
            // by the unknown-word fallback.
            int startAteWorkingStrPtr = 0;

            // Each pass consumes text either through one template or, when none matches, by moving
            // a single character into the open unknown word.
            while (remainingString.Length > 0)
            {
                ISQLEater foundAStartersToken = null;


                bool atleastOneTokenScannedOK = false;

                //This is O(n^2) so number of wierdly named functions and commands in this will case slow down.
                //if this was a regexpression, it would probably be faster

                for (int s = 0; s < SQLCOMPONENT_TEMPLATES.Count; s++)
                {
                    if (profile)
                    {
                        t.Reset();
                        t.Start();
                    }

                    EatResult AteResult = null;

                  
                    {
                        // TryEat gets the whole remaining text and reports in its EatResult
                        // whether it matched at the front and what it took.
                        foundAStartersToken = SQLCOMPONENT_TEMPLATES[s];
                        AteResult = foundAStartersToken.TryEat(remainingString);
                    }
                    if (profile)
                    {
                        t.Stop();
                        for (int i = 0; i < Times.Count; i++)
                        {
                            KeyValuePair<Type, double> pom = Times[s];
                            if (pom.Key == foundAStartersToken.GetType())
                            {
                                Times[s] = new KeyValuePair<Type, double>(pom.Key, pom.Value + t.Elapsed.TotalMilliseconds);

                                break;
                            }
                        }
                    }
                    // On a match the text is cut by the eaten length and the for loop is left, so
                    // the next pass starts again from the first template.
                    if (AteResult.AteSomething)
                    {
                        atleastOneTokenScannedOK = true;
                        // Closing the unknown word here means text such as foo,bar gives foo, the
                        // comma and then a new word bar, rather than one word.
                        working = null;
                        startAteWorkingStrPtr += AteResult.AtePortion.Length;
                        remainingString = remainingString.Substring(AteResult.AtePortion.Length);
                        foundAStartersToken.AteResult.OriginalBeforeEatPtr = startAteWorkingStrPtr;
                        tokensFound.Add(foundAStartersToken);
                        Utilities.LastEaten = foundAStartersToken;
                        // Pending Windows Forms messages are processed after each token, so the UI
                        // keeps responding during a long scan.
                        Application.DoEvents();
                        // The matched instance now belongs to the result, so its slot gets a fresh
                        // eater. The two quote literals are rebuilt through their constructors
                        // with a quote-pair argument; all others are created by reflection from
                        // the type's full name.
                        if (foundAStartersToken.GetType()==typeof(DoubleQuoteStringLiteral))
                        {
                            SQLCOMPONENT_TEMPLATES[s] = new SQL_Planner.SQL_Token_Types.Literals.DoubleQuoteStringLiteral(@"""""");
                            break;

                        }
                        else if (foundAStartersToken.GetType()==typeof(SingleQuoteStringLiteral))
                        {
                            SQLCOMPONENT_TEMPLATES[s] = new SQL_Planner.SQL_Token_Types.Literals.SingleQuoteStringLiteral("''");
                            break;

                        }
                        else
                        {
                            SQLCOMPONENT_TEMPLATES[s] = foundAStartersToken.GetType().Assembly.CreateInstance(foundAStartersToken.GetType().ToString()) as ISQLEater;
                            break;

                        }

                        
                    }

                }

                // Reached only when no template ate anything. For input abc where no template
                // matches at a, b or c, three passes append a, b and c to one UNKOWNWord that
                // carries the offset of a.
                if (!atleastOneTokenScannedOK && remainingString != "")
                {
                    if (working == null)
                    {
                        working = new UNKOWNWord();
                        working.AteResult = new EatResult();
                        // An unknown word records the offset of its first character, taken before
                        // that character is consumed.
                        working.AteResult.OriginalBeforeEatPtr = startAteWorkingStrPtr;
                        tokensFound.Add(working);
                        Utilities.LastEaten = working;

                    }
                    working.AtePortion += remainingString.Substring(0, 1);
                    remainingString = remainingString.Substring(1);
                    startAteWorkingStrPtr += 1;

                }

            }

            double fullTime = 0;
            foreach (KeyValuePair<Type, double> yo in Times)
            {
                fullTime += yo.Value;

            }

            UNKOWNWord lastUNKOWNChar = null;
            WhiteSpaceSequence lastWhiteSpace = null;
            // Second pass: a run of UNKNOWNChar tokens becomes one UNKOWNWord and a run of
            // WhiteSpace tokens becomes one WhiteSpaceSequence, each keeping the EatResult of the
            // run's first token. Any other token first flushes whichever run is pending, so token
            // order is kept.
            foreach (ISQLEater token in tokensFound)
            {
                if (token.GetType() == typeof(UNKNOWNChar))
                {
                    if (lastWhiteSpace != null)
                    {
                        tokensFound2.Add(lastWhiteSpace);
                    }
                    lastWhiteSpace = null;
                    if (lastUNKOWNChar == null)
                    {
                        lastUNKOWNChar = new UNKOWNWord();
                        lastUNKOWNChar.AtePortion = "";
                        lastUNKOWNChar.AteResult = token.AteResult;
                    }
                    lastUNKOWNChar.AtePortion += token.AtePortion;
                }
                else if (token.GetType() == typeof(WhiteSpace))
                {
                    if (lastUNKOWNChar != null)
                    {
                        tokensFound2.Add(lastUNKOWNChar);
                    }
                    lastUNKOWNChar = null;
                    if (lastWhiteSpace == null)
                    {
                        lastWhiteSpace = new WhiteSpaceSequence();
                        lastWhiteSpace.AtePortion = "";
                        lastWhiteSpace.AteResult = token.AteResult;
                    }
                    lastWhiteSpace.AtePortion += token.AtePortion;
                }
                else if (token.GetType() == typeof(SquareBracketStringLiteral))
                {
                    if (lastUNKOWNChar != null)
                    {
                        tokensFound2.Add(lastUNKOWNChar);
                    }
                    lastUNKOWNChar = null;
                    if (lastWhiteSpace != null)
                    {
                        tokensFound2.Add(lastWhiteSpace);
                    }
                    lastWhiteSpace = null;
                    // Bracketed names become plain words with their first and last character
                    // dropped, so [Order Date] gives the UNKOWNWord Order Date, which later
                    // patterns treat like an unquoted name.
                    UNKOWNWord square = new UNKOWNWord();
                    square.AtePortion = token.AtePortion.Remove(0, 1);
                    square.AtePortion = square.AtePortion.Remove(square.AtePortion.Length - 1, 1);
                    square.AteResult = token.AteResult;
                    tokensFound2.Add(square);

                }
                else if (token.GetType() == typeof(DoubleQuoteStringLiteral))
                {
                    if (lastUNKOWNChar != null)
                    {
                        tokensFound2.Add(lastUNKOWNChar);
                    }
                    lastUNKOWNChar = null;
                    if (lastWhiteSpace != null)
                    {
                        tokensFound2.Add(lastWhiteSpace);
                    }
                    lastWhiteSpace = null;
                    // Double-quoted text is unwrapped the same way, so "Name" becomes the word
                    // Name rather than a literal.
                    UNKOWNWord square = new UNKOWNWord();
                    square.AtePortion = token.AtePortion.Remove(0, 1);
                    square.AtePortion = square.AtePortion.Remove(square.AtePortion.Length - 1, 1);
                    square.AteResult = token.AteResult;
                    tokensFound2.Add(square);

                }
                else
                {
                    if (lastUNKOWNChar != null)
                    {
                        tokensFound2.Add(lastUNKOWNChar);
                    }
                    lastUNKOWNChar = null;
                    if (lastWhiteSpace != null)
                    {
                        tokensFound2.Add(lastWhiteSpace);
                    }
                    lastWhiteSpace = null;
                    tokensFound2.Add(token);

                }

            }


            // Third-pass output, which is what Parse returns.
            List<ISQLEater> tokensFound3 = new List<ISQLEater>();

            // Tracks the first argument of DATEPART or DATEADD: which function was seen, whether
            // its opening bracket has passed, and whether the scan is still in the function head.
            bool DATEPARTNext = false;
            bool DATEADDNext = false;
            bool NextDateArg = false;
            bool inDATEFunction = false;
            // For DATEPART ( yy, the tokens DATEPART, whitespace, the bracket and more whitespace
            // keep the state alive. The word yy is then offered to DATEPART_DATEPARTARG and
            // replaces the word only if that eater accepts it.
            foreach (ISQLEater token in tokensFound2)
            {
                if (token.GetType() == typeof(DATEPART))
                {
                    inDATEFunction = true;
                    DATEPARTNext = true;
                    tokensFound3.Add(token);
                }
                else if (token.GetType() == typeof(DATEADD))
                {
                    DATEADDNext = true;
                    inDATEFunction = true;
                    tokensFound3.Add(token);
                }
                else if (token.GetType() == typeof(WhiteSpaceSequence))
                {
                    // Whitespace passes through without changing the state, so spaces around the
                    // bracket do not end the lookahead.
                    tokensFound3.Add(token);
                }
                else if (token.GetType() == typeof(OpenRoundBracket) & inDATEFunction)
                {
                    tokensFound3.Add(token);
                    NextDateArg = true;
                }
                else if (token.GetType() == typeof(UNKOWNWord) & NextDateArg)
                {
                    // The argument eater is tried on the word's text alone; if it does not match,
                    // the UNKOWNWord stays unchanged.
                    if (DATEPARTNext)
                    {
                        DATEPART_DATEPARTARG arg = new DATEPART_DATEPARTARG();
                        if (arg.TryEat(token.AtePortion).AteSomething)
                        {
                            tokensFound3.Add(arg);
                        }
                        else
                        {
                            tokensFound3.Add(token);
                        }
                    }
                    else if (DATEADDNext)
                    {
                        DATEADD_DATEPARTARG arg = new DATEADD_DATEPARTARG();
                        if (arg.TryEat(token.AtePortion).AteSomething)
                        {
                            tokensFound3.Add(arg);
                        }
                        else
                        {
                            tokensFound3.Add(token);
                        }
                    }
                    else
                    {
                        tokensFound3.Add(token);

                    }

                    // Cleared whichever way the word was kept, so only the first word after the
                    // bracket is ever re-tagged.
                    DATEADDNext = false;
                    DATEPARTNext = false;
                    NextDateArg = false;
                    inDATEFunction = false;
                }
                else
                {
                    // Any other token, including a bracket that is not in a DATEPART or DATEADD
                    // head, ends the lookahead.
                    DATEADDNext = false;
                    DATEPARTNext = false;
                    NextDateArg = false;
                    inDATEFunction = false;
                    tokensFound3.Add(token);
                }

            }

            return tokensFound3;
        }
    }
}

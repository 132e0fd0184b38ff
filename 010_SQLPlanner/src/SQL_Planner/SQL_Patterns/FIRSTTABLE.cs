/*
 * Reads the table that follows FROM into a TABLESPECIFIER held in Table, either as a bare name or
 * as a connection number, a period and a name, with an optional AS alias. TryEat works on a flat
 * token list that begins with the FROM token itself. TryEatMixed works on a mixed list, starts
 * just after FROM (which it requires as leftNeighbour) and skips whitespace. TryEat records its
 * match in the returned result and AtePortion; TryEatMixed records it in Parts and ConsumedParts.
 */
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Token_Types.Keywords;
using SQL_Planner.SQL_Token_Types.Literals;
using SQL_Planner.SQL_Token_Types.Unknown;
using System;
using System.Collections.Generic;
using System.Linq;

namespace SQL_Planner.SQL_Patterns
{
    class FIRSTTABLE : ISQLPatternEater
    {
        public FIRSTTABLE()
        {
            this.ConsumedParts = new List<object>();
        }
        public DatabasePatterns.TABLESPECIFIER Table { get; set; }

        public List<object> ConsumedParts { get; set; }

        public List<object> Parts { get; set; }
        public List<ISQLEater> AtePortion { get; set; }
        public PatternEatResult TryEat(List<ISQLEater> sqlParts)
        {
            PatternEatResult per = new PatternEatResult();            
            per.AteSomething = false;
            per.AtePortion = new List<ISQLEater>();
            per.OriginalBeforEat = new List<ISQLEater>();
            per.PatternEater = this;
            per.Remaining = new List<ISQLEater>();

        
            Type[] matchType = null;
            // The patterns by length: six tokens FROM n . table AS alias, four FROM n . table,
            // four FROM table AS alias, and two FROM table.
            Type[] firstTableAS =
                                    {
                                        typeof(FROM),
                                        typeof(NumberLiteral),
                                        typeof(Period),
                                        typeof(UNKOWNWord),
                                        typeof(AS),
                                        typeof(UNKOWNWord)
                                    };
            Type[] firstTable =
                                    {
                                        typeof(FROM),
                                        typeof(NumberLiteral),
                                        typeof(Period),
                                        typeof(UNKOWNWord)
                                    };
            Type[] firstTableOnlyAS =
                                    {
                                        typeof(FROM),
                                        typeof(UNKOWNWord),
                                        typeof(AS),
                                        typeof(UNKOWNWord)
                                    };
            Type[] firstTableNoAS =
                                    {
                                        typeof(FROM),
                                        typeof(UNKOWNWord)
                                    };

            // The four checks are not exclusive, so a later match keeps the longer matchType already
            // set, and the flags set by earlier matches stay true.
            bool isPattern = false;
            bool isFullDBDotTable = false;
            bool isAsAlias = false;
            if (Utilities.DoesSQLPatternMatch(firstTableAS, sqlParts))
            {
                isPattern = true;
                isFullDBDotTable = true;
                isAsAlias = true;
                matchType = firstTableAS;
            }
            if (Utilities.DoesSQLPatternMatch(firstTable, sqlParts))
            {
                isPattern = true;
                isFullDBDotTable = true;
                matchType = matchType ?? firstTable;
            }
            if (Utilities.DoesSQLPatternMatch(firstTableOnlyAS, sqlParts))
            {
                isPattern = true;                
                isAsAlias = true;
                matchType = firstTableOnlyAS;
            }
            if (Utilities.DoesSQLPatternMatch(firstTableNoAS, sqlParts))
            {
                isPattern = true;                
                matchType = matchType ?? firstTableNoAS;
            }



            if (isPattern)
            {

                int i = 0;
                per.AteSomething = true;

                this.Table = new DatabasePatterns.TABLESPECIFIER();
                // The index of the table word depends on whether a connection number leads.
                // Example: FROM 2 . orders AS o gives ConnectionID 2, TableName orders from index
                // 3 and AliasName o from index 5. FROM orders AS o gives TableName from index 1
                // and AliasName from index 3.
                if (!isFullDBDotTable)
                {
                    this.Table.TableName = sqlParts[1].AtePortion;
                    if (isAsAlias)
                    {
                        this.Table.AliasName = sqlParts[3].AtePortion;
                    }
                }
                else
                {
                    this.Table.ConnectionID = sqlParts[1].AtePortion;
                    this.Table.TableName = sqlParts[3].AtePortion;
                    if (isAsAlias)
                    {
                        this.Table.AliasName = sqlParts[5].AtePortion;
                    }
                }


                i = 0;
                // The first matchType.Length tokens, FROM included, are eaten. With FROM orders
                // WHERE, the two-token form eats FROM orders and Remaining starts at WHERE.
                // OriginalBeforEat copies the whole input.
                for (; i < matchType.Length; i++)
                {
                    per.AtePortion.Add(sqlParts[i]);
                }
                i = matchType.Length;
                for (; i < sqlParts.Count; i++)
                {
                    per.Remaining.Add(sqlParts[i]);
                }

                i = 0;
                for (; i < sqlParts.Count; i++)
                {
                    per.OriginalBeforEat.Add(sqlParts[i]);
                }
                this.AtePortion = per.AtePortion;
            }
            return per;

        }

        public List<object> TryEatMixed(List<object> tokensOrPatterns, 
                                        object leftNeighbour, 
                                        int itsp)
        {
            // Returns an empty list and leaves Table as it was when there is no left neighbour or
            // it is not exactly of type FROM.
            List<object> lstParts = new List<object>();
            // can only eat if left neighbour is from
            if (leftNeighbour == null)
            {
                return lstParts;
            }
            if (leftNeighbour.GetType() == typeof(FROM))            
            {
                // Every token walked goes into ConsumedParts. Whitespace and open brackets are
                // skipped, everything else goes into lstParts, and the walk ends after the first
                // UNKOWNWord. Example: space 2 . orders gives lstParts 2, ., orders; space orders
                // gives just orders.
                for (int i = itsp; i < tokensOrPatterns.Count; i++)
                {       
                    this.ConsumedParts.Add(tokensOrPatterns[i]);
                    if (tokensOrPatterns[i].GetType() == typeof(WhiteSpaceSequence) ||
                        tokensOrPatterns[i].GetType() == typeof(OpenRoundBracket))
                    {
                        continue;
                    }
                    lstParts.Add(tokensOrPatterns[i]);
                    if (tokensOrPatterns[i].GetType() == typeof(UNKOWNWord))
                    {
                        break; //either before alias or its the end
                    }
                }
                // check if what we ate is actually a table
                if (lstParts.Count > 0)
                {
                    // A leading word becomes the table name alone. A leading number must be
                    // followed by a period and a word to become ConnectionID and TableName; any
                    // other leading token clears the list.
                    if (lstParts[0].GetType() == typeof(UNKOWNWord))
                    { 
                        this.Table = new DatabasePatterns.TABLESPECIFIER();                    
                        this.Table.TableName = ((UNKOWNWord)lstParts[0]).AtePortion;
                    }
                    else if (lstParts[0].GetType() == typeof(NumberLiteral))
                    {
                        if (lstParts.Count >= 3)
                        {

                            if (lstParts[1].GetType() == typeof(Period) &&
                                lstParts[2].GetType() == typeof(UNKOWNWord))
                            {
                                this.Table = new DatabasePatterns.TABLESPECIFIER();
                                this.Table.ConnectionID = ((NumberLiteral)lstParts[0]).AtePortion;
                                this.Table.TableName = ((UNKOWNWord)lstParts[2]).AtePortion;

                            }
                            else
                            {
                                lstParts.Clear();
                            }
                        }                            
                    }
                    else
                    {
                        lstParts.Clear();
                    }
                }

                // "AS alias" after the table gives the alias the FROM clause and the alias look-ups read.
                int a = itsp + this.ConsumedParts.Count;
                if (this.Table != null && lstParts.Count > 0 && a + 4 <= tokensOrPatterns.Count &&
                    Utilities.DoesMixedSQLPatternMatch(new[] { typeof(WhiteSpaceSequence), typeof(AS), typeof(WhiteSpaceSequence), typeof(UNKOWNWord) }, tokensOrPatterns, a))
                {
                    this.Table.AliasName = ((UNKOWNWord)tokensOrPatterns[a + 3]).AtePortion;
                    // The four alias tokens go into ConsumedParts but not into lstParts, so Parts
                    // holds only the table tokens.
                    this.ConsumedParts.AddRange(tokensOrPatterns.GetRange(a, 4));
                }
            }

            this.Parts = lstParts;
            return lstParts;
        }

        public List<DatabasePatterns.TABLEFIELDSPECIFIER> FieldsInvolved {get {
                throw new NotSupportedException();
            } set { throw new NotSupportedException(); }}
    }
}

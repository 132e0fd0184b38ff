using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using SQL_Planner.Interfaces;
using System.Reflection;
using FENVELIN;

namespace SQL_Planner
{
    /// <summary>
    /// Static helpers shared by the planner: delimiter choice per SQL standard, join style choice,
    /// and token-pattern matching over lists of eaters. All state here is static, so one setting
    /// applies to every caller at once.
    /// </summary>
    public class Utilities
    {

    

            /// <summary>
            /// Set by eaters as they consume tokens. The begin-match helpers read it to decide
            /// whether a keyword may start here, so it must be updated before the next match is
            /// tried.
            /// </summary>
            public static SQL_Planner.Interfaces.ISQLEater LastEaten { get; set; }
            public enum SQLExecutionContext
            {
                Native,//local SQLServer or mySQL data etc
                WorkerDB,//evdavia worker db on remote machine in cloud
                SQLServer
            }
            /// <summary>
            /// EvdaviaSQLStandardID starts at -1, which matches no case in the delimiter switches.
            /// Until it is loaded, Native context falls to the default double quote.
            /// </summary>
            static Utilities()
            {
                CurrentSQLExecutionContext = SQLExecutionContext.Native;
                EvdaviaSQLStandardID = -1;//value needed to load later
            }

            public static SQLExecutionContext CurrentSQLExecutionContext{get;set;}
            public static int EvdaviaSQLStandardID { get; set; }
            static public string WorkerDBType {get;set;}
   
           /// <summary>
           /// True only in Native context with standard 1, 5, 6 or 7. WorkerDB context always gets
           /// the new join style, whatever the standard is.
           /// </summary>
           public static bool IsOldSQLJoinStyle()
            {
                bool isoldstyle = false;
                //post 8.0 receiveand respond sends over up to 4 arguments, the 4th 
                //being the answer to the question - is this request comng from any context/source that should see old or new Sql Join style?
                if(Utilities.CurrentSQLExecutionContext == SQLExecutionContext.Native && (Utilities.EvdaviaSQLStandardID == 1 ||Utilities.EvdaviaSQLStandardID == 5 ||Utilities.EvdaviaSQLStandardID == 6 || Utilities.EvdaviaSQLStandardID == 7))
                {//old style - SQLSERVER 2000, Postgres,Access 2000, Evdavia DWH, and GSQL
                    isoldstyle = true;
                }
            // Note evdavia5 is the SQLSERVER 2000 based Evdavia DWH 
               return isoldstyle;
            }
            
            /// <summary>
            /// Example: with standard 0 in Native context, "Orders" becomes "[Orders]". With
            /// standard 3 the name comes back bare.
            /// </summary>
            public static string WrapSQLTableOrField(string tableorfield)
            {
     
                return GetCorrectOpenDelimiter()+tableorfield+GetCorrectCloseDelimiter();
            }
            /// <summary>
            /// Must stay in step with GetCorrectCloseDelimiter. Each standard ID has to give a
            /// matching pair, or wrapped names will not parse.
            /// </summary>
            public static string GetCorrectOpenDelimiter()
            {
                if(Utilities.CurrentSQLExecutionContext == SQLExecutionContext.Native)
                {

                    //2002-07-17: turns out in UNIX filesystem and Postgres seems to follow,the double quotes are case sensitive so delimited tables/fields with double quotes in Postgres need to be upper case as defined
                //whereas in Access and others (SQLserver?) , its caseinsensitive so case when double quotes are used in define of tables or fields?
             string OpenDelim = "\"";//2002-07-14; open delimiter is same as close delimiter except for a few cases - default to "
                // Only 0 and 6 give brackets and only 3 gives no delimiter. Every other ID, known
                // or not, ends up with a double quote.
                switch (Utilities.EvdaviaSQLStandardID)
                        {
                        case 0 :
                           {
                                 //SQLSERVER uses [ and ]
                             OpenDelim = "[";
                            }
                            break;
                    case 1: //SQLServer 2000 - NO GOOD DON'T liekm cose double quotes get messed with in Evdavia query process becasue we use them as delimitersfor taet texxt and to show speciic field order intables in HAVING etc
                        //Access and Postgres use Double quotes
                        break;
                        case 2:
                             //Access
                        break;
                        case 3:
                            OpenDelim = "";
                            break;
                        case 4:
                            break;
                        case 5:
                        //Evdavia uses Microsoft SQL Server database (with no database name as readonly property and then [dbo].["Data"] for tables
                        // in Crystal Reports) [dbo].[tableName].[FieldName] seems to be the order for fields etc, seems it might be case insensitve for it's Delimited Table/Field names in Crystal Reports 2002-07-14
                        //we refer to tables in our SQL with double quotes sourrounding, so change opencolumn delimiter to this (need to change close one too) whenever we need to render a query
                        //for the datawarehouse's SQLServer databse
                        break;
                        case 6:
                            OpenDelim = "[";
                        break;
                        case 7:
                        break;
                        case 8:
                        break;
                        default :
                            OpenDelim = "\"";
                        break;
                        }
                    return OpenDelim;
                }
                // WorkerDB context ignores the standard ID and always uses double quotes.
                return "\"";//in case of WorkerDB
            }

              /// <summary>
              /// Mirror of GetCorrectOpenDelimiter. Any case changed there must be changed here
              /// too.
              /// </summary>
              public static string GetCorrectCloseDelimiter ()
            {
                if(Utilities.CurrentSQLExecutionContext == SQLExecutionContext.Native)
                { 
           
                        //2002-07-17: turns out in UNIX filesystem and Postgres seems to follow,the double quotes are case sensitive so delimited tables/fields with double quotes in Postgres need to be upper case as defined
                        //whereas in Access and others (SQLserver?) , its caseinsensitive so case when double quotes are used in define of tables or fields?
                
                              string CloseDelim = "\"";//2002-07-14; open delimiter is same as close delimiter except for a few cases - default to "
                            switch (Utilities.EvdaviaSQLStandardID)
                            {
                            case 0 :
                               {
                                     //SQLSERVER uses [ and ]
                                 CloseDelim = "]";
                                }
                                break;
                            case 1: //SQLServer 2000 - NO GOOD DON'T liekm cose double quotes get messed with in Evdavia query process becasue we use them as delimitersfor taet texxt and to show speciic field order intables in HAVING etc
                            //Access and Postgres use Double quotes
                            break;
                            case 2:
                                 //Access
                            break;
                            case 3:
                                CloseDelim = "";
                                break;
                            case 4:
                                break;
                            case 5:
                            //Evdavia uses Microsoft SQL Server database (with no database name as readonly property and then [dbo].["Data"] for tables
                            // in Crystal Reports) [dbo].[tableName].[FieldName] seems to be the order for fields etc, seems it might be case insensitve for it's Delimited Table/Field names in Crystal Reports 2002-07-14
                            //we refer to tables in our SQL with double quotes sourrounding, so change opencolumn delimiter to this (need to change close one too) whenever we need to render a query
                            //for the datawarehouse's SQLServer databse
                            break;
                            case 6:
                                 CloseDelim = "]";
                            break;
                            case 7:
                            break;
                            case 8:
                            break;
                            default :
                                CloseDelim = "\"";
                            break;
                            }
                        return CloseDelim;
                }
                return "\"";//in case of WorkerDB
            }
    
  
  
        /// <summary>
        /// Calls ToString(Renamer) by reflection when the object's type declares one, and plain
        /// ToString() otherwise. A null obj throws at GetType.
        /// </summary>
        public static string GetCorrectToString(object obj, Renamer renamer)
        {
           
            string ret = "";
            Type objType = obj.GetType();
            MemberInfo[] members;
            members = objType.GetMethods();
            bool hasRenamerToString = false;
            foreach (MemberInfo mbr in members)
            {
                // The match is on the reflected signature text. If the Renamer delegate or its
                // namespace is renamed, this string stops matching and the plain ToString() is
                // used without any error.
                if (mbr.ToString() == "System.String ToString(Renamer)")
                {
                    hasRenamerToString = true;
                    break;
                }
            }

            if (!hasRenamerToString)
            {
                ret = obj.ToString();
            }
            else
            {
                // Invoked by name with a single Renamer argument. The overload check above is what
                // keeps this from reaching a ToString with no matching parameters.
                ret = (string)objType.InvokeMember("ToString", BindingFlags.InvokeMethod, null, obj, new object[] { renamer });
            }
            return ret;
  
        }
        /// <summary>
        /// Maps a pattern part to the text it should render as. Passed into ToString(Renamer)
        /// overloads.
        /// </summary>
        public delegate string Renamer(ISQLPatternEater part);


        /// <summary>
        /// Case-insensitive prefix match that also needs white space, or the end of the string,
        /// right after the match. Example: "select" matches "SELECT a" and "select", but not
        /// "selected".
        /// </summary>
        public static bool IsBeginMatchAndFollowedByWhiteSpace(string matchString, string wholeString)
        {
            bool isMatch = true;
            
            // A keyword may only start after white space or at the very beginning, when nothing
            // has been eaten yet. Any other last token rejects the match before the text is looked
            // at.
            if(LastEaten != null && LastEaten.GetType() != typeof(WhiteSpace))
            {
                return false;
            }
            // Guards the Substring below against a string shorter than the keyword.
            if (wholeString.Length < matchString.Length) return false;
            string matchAgainst = wholeString;
            if (string.Compare(matchAgainst.Substring(0, matchString.Length), matchString, true) == 0)
            {
                matchAgainst = matchAgainst.Substring(matchString.Length);
                // An empty rest counts as a match. Otherwise the next character must be something
                // the WhiteSpace eater accepts.
                if (matchAgainst != "" && !(new WhiteSpace().TryEat(matchAgainst)).AteSomething)
                {//2014-07-16 - added the space check to allow check for any sql white space incl tabs and carr ret
                    isMatch = false;
                }
            }
            else
            {
                isMatch = false;
            }
            return isMatch;
        }

        /// <summary>
        /// 2014-07-28 when wholestring is ",take" for instance, then when checking for beign match of takeSKU, there is no white space following takeSKU but the substring comes frmo a list of SQLEaters and the white space has already been eaten by a SQLEater that doens't undersatnd white space and left it so the original matching would fail, to remedy this we tried to pass around some global info on what was eatne last and so I'm off the hook on needing to know about white space as at least first in the list of white spaces (as I was checking the character directly as " " above in the previous version of this IsBeginMatchAndFollowedByWhiteSpace func.
        /// </summary>
        /// <param name="matchString"></param>
        /// <param name="wholeString"></param>
        /// <returns></returns>
        public static bool IsBeginMatchAndFollowedByWhiteSpaceOrRoundBracketOrComma(string matchString, string wholeString)
        {
            bool isMatch = true;

            //2015-06-02 - LastEaten of type Comma - there still seems to be an issue in which when previous token eats a falg token it doesn't make
            //  the flage available for the next (as we are not passing previous tokens result to patternmatcher to maintain matching pattern)
            //  (but passing it to individual matchers ???
            if (LastEaten != null)
            {
                // A null LastEaten is let through, so a match at the very start of the input is
                // allowed.
                if(LastEaten.GetType() == typeof(WhiteSpace) || LastEaten.GetType() == typeof(Comma) || LastEaten.GetType() == typeof(OpenRoundBracket))
                {
                    //good
                }
                else
                {
                    return false;
                }
                
            }
            if (wholeString.Length < matchString.Length) return false;
            string matchAgainst = wholeString;
            if (string.Compare(matchAgainst.Substring(0, matchString.Length), matchString, true) == 0)
            {
                matchAgainst = matchAgainst.Substring(matchString.Length);
                // Any one of the four eaters accepting the rest is enough. The keyword only fails
                // when none of them eats.
                if (matchAgainst != "" && !(new WhiteSpace().TryEat(matchAgainst)).AteSomething  && 
                    !(new CloseRoundBracket().TryEat(matchAgainst)).AteSomething && !(new Comma().TryEat(matchAgainst)).AteSomething && !(new OpenRoundBracket().TryEat(matchAgainst)).AteSomething
                    )
                {//2014-07-16 - added the space check to allow check for any sql white space incl tabs and carr ret
                    isMatch = false;
                }
            }
            else
            {
                isMatch = false;
            }
            return isMatch;
        }


        /// <summary>
        /// Position-by-position check from index 0. A plain eater type must equal the token's exact
        /// runtime type, so subclasses do not match. A pattern eater type is created fresh and must
        /// eat something from the tokens starting at that position. True for an empty pattern.
        /// </summary>
        public static bool DoesSQLPatternMatch(System.Type[] pattern, List<ISQLEater> sqlParts)
        {
            bool matches = true;
            int extraEaten = 0;
            for (int currentPatternSize = 0; currentPatternSize < pattern.Length; currentPatternSize++)
            {
                // A pattern longer than the remaining tokens fails here, before any index goes out
                // of range.
                if (currentPatternSize + extraEaten > sqlParts.Count -1)
                {//2015-08-20 this check for myClass = 0+1 to get out of loop at end if the pattern being matching against is bigger than the sql remaining t omatch (see below for <= ...>=
                    matches = false;
                    break;
                }
                
                 Type[] patternInterfaces = pattern[currentPatternSize].GetInterfaces();
                bool isPatternEater = false;
                bool isEater = false;
                // Stops at the first of the two interfaces found. A type that implements both is
                // treated by whichever comes first in GetInterfaces. A type that implements
                // neither is skipped and counts as matching.
                foreach (Type ptnInterface in patternInterfaces)
                {
                    if (ptnInterface == typeof(ISQLEater))
                    {
                        isEater = true;
                        break;
                    }
                    if (ptnInterface == typeof(ISQLPatternEater))
                    {
                        isPatternEater = true;
                        break;
                    }
                }

                if (isEater)
                {
                    if (sqlParts[currentPatternSize + extraEaten].GetType() != pattern[currentPatternSize])
                    {
                        matches = false;
                        break;
                    }
                 }
                else if(isPatternEater)
                {
                    // The next pattern slot is compared against the first token after the ones
                    // the pattern eater used.
                    PatternEatResult patternEaten = ((ISQLPatternEater)Activator.CreateInstance(pattern[currentPatternSize])).TryEat(Utilities.CopyListOfSQLEaters(sqlParts, currentPatternSize + extraEaten));
                    if (patternEaten.AteSomething == false)
                    {
                        matches = false;
                        break;
                    }
                    extraEaten += patternEaten.AtePortion.Count() - 1;
                }
            }
            return matches;
        }

          /// <summary>
          /// Same as DoesSQLPatternMatch, but every token index is shifted by itsp. Example: itsp 2
          /// compares pattern[0] with sqlParts[2].
          /// </summary>
          public static bool DoesSQLPatternMatch2(System.Type[] pattern, List<SQL_Planner.Interfaces.ISQLEater> sqlParts, int itsp)
        {
            bool matches = true;
            int extraEaten = 0;
             
            for (int currentPatternSize = 0; currentPatternSize < pattern.Length; currentPatternSize++)
            {
                // Fails once pattern position plus offset runs past the last token, so a pattern
                // that would reach beyond the end never matches.
                if (currentPatternSize + itsp + extraEaten > sqlParts.Count - 1)
                {//2015-08-20 this check for myClass = 0+1 to get out of loop at end if the pattern being matching against is bigger than the sql remaining t omatch (see below for <= ...>=
                    matches = false;
                    break;
                }

                Type[] patternInterfaces = pattern[currentPatternSize].GetInterfaces();
                bool isPatternEater = false;
                bool isEater = false;
                foreach (Type ptnInterface in patternInterfaces)
                {
                    if (ptnInterface == typeof(ISQLEater))
                    {
                        isEater = true;
                        break;
                    }
                    if (ptnInterface == typeof(ISQLPatternEater))
                    {
                        isPatternEater = true;
                        break;
                    }
                }

                if (isEater)
                {
                if (sqlParts[currentPatternSize + itsp + extraEaten].GetType() != pattern[currentPatternSize])
                {
                    matches = false;
                    break;
                }
                }
                else if (isPatternEater)
                {
                    PatternEatResult patternEaten = ((ISQLPatternEater)Activator.CreateInstance(pattern[currentPatternSize])).TryEat(Utilities.CopyListOfSQLEaters(sqlParts, currentPatternSize + itsp + extraEaten));
                    if (patternEaten.AteSomething == false)
                    {
                        matches = false;
                        break;
                    }
                    extraEaten += patternEaten.AtePortion.Count() - 1;
                }
            }
            return matches;
        }

        /// <summary>
        /// Exact runtime type comparison of each pattern entry against tokensOrPatterns starting at
        /// itsp. No pattern eater is run here.
        /// </summary>
        public static bool DoesMixedSQLPatternMatch(Type[] pattern, List<object> tokensOrPatterns, int itsp)
        {
            bool matches = true;
            if (pattern.Length + itsp > tokensOrPatterns.Count) return false;
            for (int currentPatternSize = 0; currentPatternSize < pattern.Length; currentPatternSize++)
            {
                if (pattern[currentPatternSize] != tokensOrPatterns[currentPatternSize + itsp].GetType() )
                {
                    matches = false;
                    break;
                }
            }
            return matches;
        }

        /// <summary>
        /// Shallow copy. The list is new, but the elements are the same objects.
        /// </summary>
        public static List<X> CopyList<X>(List<X> listToCopy)
        {
            return Utilities.CopyList(listToCopy, 0, listToCopy.Count);
        }


        public static List<X> CopyList<X>(List<X> listToCopy, int copyFromIndex)
        {
            return Utilities.CopyList(listToCopy, copyFromIndex, listToCopy.Count - copyFromIndex);
        }

        /// <summary>
        /// Copies at most howManyToCopy items from copyFromIndex, stopping early at the end of the
        /// list. Example: 5 items, from 3, count 10 gives 2 items. A start at or past Count gives
        /// an empty list. A negative start throws.
        /// </summary>
        public static List<X> CopyList<X>(List<X> listToCopy, int copyFromIndex, int howManyToCopy)
        {
            List<X> list = new List<X>();
            int currentCopied = 0;
            for (int currentToCopy = copyFromIndex; currentToCopy < listToCopy.Count; currentToCopy++)
            {
                list.Add(listToCopy[currentToCopy]);
                currentCopied++;
                // When howManyToCopy is zero or less, one item is still copied before this check
                // stops the loop.
                if(currentCopied >= howManyToCopy)
                {
                    break;
                }
            }
            return list;
        }

        public static List<ISQLEater> CopyListOfSQLEaters(List<ISQLEater> listToCopy)
        {
            return CopyListOfSQLEaters(listToCopy, 0);
        }

        /// <summary>
        /// Shallow tail copy from copyFromIndex. A start at or past Count gives an empty list.
        /// Pattern eaters get a fresh list, so advancing through it does not touch the caller's
        /// list.
        /// </summary>
        public static List<ISQLEater> CopyListOfSQLEaters(List<ISQLEater> listToCopy, int copyFromIndex)
        {
            List<ISQLEater> list = new List<ISQLEater>();
            for (int currentToCopy = copyFromIndex; currentToCopy < listToCopy.Count; currentToCopy++)
            {
                list.Add(listToCopy[currentToCopy]);
            }
            return list;
        }

        public static List<ISQLPatternEater> CopyListOfSQLPatternEaters(List<ISQLPatternEater> listToCopy)
        {
            return CopyListOfSQLPatternEaters(listToCopy, 0);
        }

        public static List<ISQLPatternEater> CopyListOfSQLPatternEaters(List<ISQLPatternEater> listToCopy, int copyFromIndex)
        {
            List<ISQLPatternEater> list = new List<ISQLPatternEater>();
            for (int currentToCopy = copyFromIndex; currentToCopy < listToCopy.Count; currentToCopy++)
            {
                list.Add(listToCopy[currentToCopy]);
            }
            return list;
        }
        public static bool DoesSQLMixedPatternMatch(System.Type[] pattern, List<ISQLEater> sqlParts)
        {
            bool matches = true;
            for (int currentPatternSize = 0; currentPatternSize < pattern.Length; currentPatternSize++)
            {
                //2017-07-07 this is allowing patterns with 3 SQLPatternEater parts to evaluate when only 2 sqlparts available for matching
                //watch for consequences - hopefully none show up as eariler in the matching there is a check on ((LastEaten == null) || (LastEaten != null && LastEaten.GetType() == typeof(Sell)) etc which was messing things up but this one might not be neccessary

                if (currentPatternSize > sqlParts.Count - 1)
                {//2015-08-20 this check for myClass = 0+1 to get out of loop at end if the pattern being matching against is bigger than the sql remaining t omatch (see below for <= ...>=
                    matches = false;
                    break;
                }

                if (typeof(ISQLEater).IsAssignableFrom(pattern[currentPatternSize]))
                {
                    if (sqlParts[currentPatternSize].GetType() != pattern[currentPatternSize])
                    {
                        matches = false;
                        break;
                    }
                }
                else if (typeof(ISQLPatternEater).IsAssignableFrom(pattern[currentPatternSize]))
                {
                    if (((ISQLPatternEater)Activator.CreateInstance(pattern[currentPatternSize])).TryEat(Utilities.CopyListOfSQLEaters(sqlParts, currentPatternSize)).AteSomething == false)
                    {
                        matches = false;
                        break;
                    }
                }
            }
            return matches;
        }

        /// <summary>
        /// Each row of mixedBag is one slot of alternatives, tried in order, and the first
        /// alternative that eats wins. A plain eater type takes one token of that exact type. A
        /// pattern eater type takes whatever it eats. A null in a row makes the slot optional: when
        /// nothing in the row eats, a null goes into MatchParts and matching goes on.
        /// </summary>
        public static Evdavia.UNISQL.MixedBagEatResult TryEatMixedBag(Type[][] mixedBag, List<ISQLEater> sqlParts)
        {
            //2014-07-23 passed in function must now pass in a list of like type SQLEaters for mxedbag since it may contain SQLPatternEaters as well which we now do - this is a list of only eaters but may include zero length elements which can be ignored
            Evdavia.UNISQL.MixedBagEatResult result = new Evdavia.UNISQL.MixedBagEatResult();
            result.IsMatch = true;

            // Empty input never matches, even when every slot is optional.
            if (sqlParts.Count == 0)
            {
                result.IsMatch = false;
                return result;
            }

            // Works on a copy, so the caller's list is not changed by the eating below.
            result.Remaining = Utilities.CopyListOfSQLEaters(sqlParts, 0);
            for (int atType = 0; atType < mixedBag.Length; atType++)
            {
                bool currentTypeEaten = false;
                bool ignoredNulls = false;
                for (int currentPatternSize = 0; currentPatternSize < mixedBag[atType].Length; currentPatternSize++)
                {
                    if (mixedBag[atType][currentPatternSize] == null)
                    {
                        ignoredNulls = true;
                        continue;
                    }
                    Type objType = mixedBag[atType][currentPatternSize];
                    Type[] interfaces = objType.GetInterfaces();
                    bool isEater = false;
                    foreach (Type theInterface in interfaces)
                    {
                        if (theInterface == typeof(ISQLEater))
                        {
                            isEater = true;
                            break;
                        }
                    }
                    if (isEater)
                    {
                        // Remaining[0] is safe here because the loop stops as soon as Remaining
                        // becomes empty.
                        if (objType != result.Remaining[0].GetType())
                        {//false type of sql part in this pattern, move on
                            continue;
                        }
                        else
                        {
                            currentTypeEaten = true;
                            result.Consumed.Add(result.Remaining[0]);
                            result.MatchParts.Add(result.Remaining[0]);
                            result.Remaining = Utilities.CopyListOfSQLEaters(result.Remaining, 1);
                            break;//found sql part eaten, move on
                        }
                    }
                    else
                    {
                        ISQLPatternEater patternEater = (ISQLPatternEater)Activator.CreateInstance(objType);
                        PatternEatResult tryEat = patternEater.TryEat(result.Remaining);
                        if (tryEat.AteSomething == true)
                        {
                            currentTypeEaten = true;
                            result.Consumed.AddRange(tryEat.AtePortion);
                            // One MatchParts entry per slot, holding the pattern eater itself.
                            // Consumed gets every token it ate, so MatchParts and Consumed can
                            // differ in length.
                            result.MatchParts.Add(tryEat.PatternEater);
                            result.Remaining = tryEat.Remaining;
                            break;
                        }
                        else
                        {//false pattern in this sql brown bag, move on
                            continue;
                        }
                    }
                }

                // Placeholder that keeps MatchParts indexed by slot when an optional slot is
                // skipped.
                if (!currentTypeEaten && ignoredNulls)
                {
                    result.MatchParts.Add(null);
                }

                if (!currentTypeEaten && !ignoredNulls)
                {
                    result.IsMatch = false;
                    break;
                }
                // Running out of tokens stops the loop with IsMatch still true, even if later
                // slots are not optional. Callers cannot tell a full match from a partial one by
                // IsMatch alone.
                if (result.Remaining.Count == 0 || !result.IsMatch)
                {
                    break;
                }
            }
            return result;
        }
    }

    /// <summary>
    /// Token holder only. TryEat always throws, so this type can only hold state set by others,
    /// through AtePortion and AteResult.
    /// </summary>
    class WhiteSpaceSequence : SQL_Planner.Interfaces.ISQLEater
    {
        public string AtePortion { get; set; }

        public EatResult AteResult
        {
            get;
            set;
        }

        public EatResult TryEat(string SQLDinner)
        {
            throw new Exception("I cannot eat any SQL dinner directly");
        }
    }
}

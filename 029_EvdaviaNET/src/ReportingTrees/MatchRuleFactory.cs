/*
 * Turns a rule string into the matching IMatchRule by testing for keywords in a fixed order, and
 * returns null when no form fits.
 */
using System;
using System.Linq;

namespace Evdavia.NET.ReportingTrees
{
    /// This is match rule factory that parses the match rule and returns the appropriate 
    /// match rule object type
    internal class MatchRuleFactory
    {
        public static IMatchRule GetMatchRule(string matchRuleString)
        {
            IMatchRule matchRule = null;
            
            
            // A null or empty rule string yields no rule object.
            if (string.IsNullOrEmpty(matchRuleString))
            {
                matchRule = null;
            }
            else if (matchRuleString.IndexOf(" TO ", StringComparison.InvariantCultureIgnoreCase) != -1)
            {

                // " TO " is checked first, so a string holding both " TO " and " OR ", such as
                // "1000 TO 1999 OR 3000", becomes a range rule; all keyword tests ignore case.
                RangeMatchRule rangeMatchRule = new RangeMatchRule();
                rangeMatchRule.MatchRuleString = matchRuleString;
                
                matchRule = rangeMatchRule;
            }
            else if (matchRuleString.IndexOf(" AND ", StringComparison.InvariantCultureIgnoreCase) != -1)
            {

                // " AND " wins over " OR ", so "1* OR 2* AND 3*" becomes an AND rule whose first
                // part is "1* OR 2*".
                ANDMatchRule andMatchRule = new ANDMatchRule();
                andMatchRule.MatchRuleString = matchRuleString;
                matchRule = andMatchRule;
            }
            else if (matchRuleString.IndexOf(" OR ", StringComparison.InvariantCultureIgnoreCase) != -1)
            {

                ORMatchRule orMatchRule = new ORMatchRule();
                orMatchRule.MatchRuleString = matchRuleString;
            
                matchRule = orMatchRule;
                    }
            else if (!matchRuleString.Trim().Contains(" "))
            {
                // Only a string with no space left after trimming becomes a simple rule, and it
                // keeps its untrimmed text; "10 20", which has spaces but no keyword, falls
                // through to null.
                SimpleMatchRule simpleMatchRule = new SimpleMatchRule();
                simpleMatchRule.MatchRuleString = matchRuleString;
                matchRule = simpleMatchRule;
            }
           
            return matchRule;
        }
    }

}

/*
 * Holds the string tests used by match rules. IsSimpleMatch turns a rule pattern into an anchored
 * regular expression in which '?' stands for one character and a single trailing '*' for any tail,
 * with every other symbol taken literally. IsGTE and IsLTE compare a value position by position
 * with a bound of the same length: runs of digits in the bound are compared as whole numbers,
 * letters by character code, and other characters must be equal. The private helpers classify
 * ASCII digits and letters and test whether a string parses as a long.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;

namespace Evdavia.NET.ReportingTrees
{
    /// This is the MatchUtilities class that defines some utility functions related for parsing
    /// the various match rules.
    internal class MatchUtilities
    {
        const string WILDCARDCHAR = "*";
        /// This function checks for a simple match.
        public static bool IsSimpleMatch(string stringToCheck, string matchRuleString)
        {
            // An empty value or an empty rule never matches, not even with a rule of "*".
            if (string.IsNullOrEmpty(stringToCheck))
            {
                return false;
            }

            if (string.IsNullOrEmpty(matchRuleString))
            {
                return false ;
            }

            // Without '*', a rule can only match a value of its own length, since each '?' or
            // literal stands for exactly one character; this check returns early for a shorter
            // rule.
            if (matchRuleString.Length < stringToCheck.Length)
            {
                if (! matchRuleString.Contains(WILDCARDCHAR))
                {
                    return false;
                }
            }


            Boolean returnVal = false;
            
            string rex = matchRuleString;

            if (!String.IsNullOrEmpty(rex))
            {
                // '*' is a wildcard only when it is the rule's single star and its last character,
                // so "4*" becomes "^4.*$"; anywhere else it stays literal, and "*0" matches only
                // the text "*0".
                bool gradStar = false;
                if ((rex.EndsWith(WILDCARDCHAR)) && (rex.IndexOf('*') == rex.Length - 1))
                {
                    gradStar = true;
                }

                // Every symbol other than a letter, digit, '?' or a wildcard star is escaped so
                // the regex engine reads it literally, so "10-2?" becomes ^10\-2.$; each distinct
                // symbol is collected once, so Replace runs once per symbol.
                List<Char> specialChars = new List<char>();
                foreach (Char c in rex)
                {
                    if (!Char.IsLetterOrDigit(c))
                    {
                        if ((c != '?') && (gradStar == false || c != '*'))
                        {
                            if (specialChars.Contains(c) == false)
                            {
                                specialChars.Add(c);
                            }
                        }
                    }
                }
                foreach (Char c in specialChars)
                {
                    rex = rex.Replace(c.ToString(), @"\" + c.ToString());
                }
             
                  // '?' becomes '.', which matches any one character; this is why '?' was not
                  // escaped above.
                  rex = rex.Replace("?", ".");
                  
                if (gradStar)
                {
                    rex = rex.Replace("*", ".*");
                }
                
            }

            // Anchoring makes the pattern cover the whole value, and the match is case-sensitive,
            // so "ab?" does not match "AB1".
            rex = "^" + rex + "$";

            Match theMatch = Regex.Match(stringToCheck, rex);
            if (theMatch.Success)
            {
                returnVal = true;
            }


            return returnVal;
        }

        /// <summary>
        /// Only the ASCII characters '0' to '9' count; other Unicode digits do not.
        /// </summary>
        private static Boolean IsNumericChar(char toCheck)
        {
            if ((Convert.ToInt16(toCheck) >= Convert.ToInt16('0')) && (Convert.ToInt16(toCheck) <= Convert.ToInt16('9')))
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Uses long.TryParse with its default style, so a sign or surrounding spaces still count
        /// as numeric, while digits beyond the range of a long do not.
        /// </summary>
        private static Boolean IsNumeric(string toCheck)
        {
            long withoutUsingTheNumber;
            return (long.TryParse(toCheck, out withoutUsingTheNumber));
        }

        /// <summary>
        /// True for ASCII letters of either case and for ASCII digits.
        /// </summary>
        private static Boolean IsComparableChar(char toCheck)
        {
            if ((((Convert.ToInt16(toCheck) >= Convert.ToInt16('A')) && (Convert.ToInt16(toCheck) <= Convert.ToInt16('Z'))) ||
                ((Convert.ToInt16(toCheck) >= Convert.ToInt16('a')) && (Convert.ToInt16(toCheck) <= Convert.ToInt16('z'))) ||
                (Convert.ToInt16(toCheck) >= Convert.ToInt16('0')) && (Convert.ToInt16(toCheck) <= Convert.ToInt16('9'))))
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Returns true only when the value has the rule's length and every position is at or above
        /// the rule; any '&amp;' in the rule is first turned into '?'. For rule "10?5" and value
        /// "12A7", the run "10" gives 12 &gt;= 10, '?' skips 'A', and 7 &gt;= 5, so the result is
        /// true.
        /// </summary>
        public static Boolean IsGTE(string stringToCheck, string matchRuleString)
        {
            //?  Used to denote any single character 
            Boolean returnVal = false;

            // 08/09/03 This is special. ? here means ignore.

            matchRuleString = matchRuleString.Replace("&", "?");


            // Values of a different length return false without any comparison.
            if (stringToCheck.Length == matchRuleString.Length)
            {
                returnVal = true;

                for (int j = 0; j < stringToCheck.Length; j++)
                {
                    // A digit in the rule starts a run of consecutive rule digits; the value
                    // characters at the same positions are compared as one number, and j moves to
                    // the end of the run.
                    if (IsNumericChar(matchRuleString[j]))
                    {
                        Boolean endCheck = false;

                        string rulestr = matchRuleString[j].ToString();
                        string checkstr = stringToCheck[j].ToString();

                        // Each run is checked on its own, so the test is not a single ordering of
                        // the whole string: with rule "10-50", the value "20-10" fails because 10
                        // is below 50.
                        while ((j < stringToCheck.Length - 1) && (IsNumericChar(matchRuleString[j + 1])))
                        {
                            rulestr += matchRuleString[j + 1].ToString();
                            checkstr += stringToCheck[j + 1].ToString();
                            j += 1;
                        }
                        
                        // If the value's characters in the run do not parse as a number, such as
                        // "1A", endCheck stays false and the whole test fails.
                        if (IsNumeric(checkstr))
                        {
                            Int64 checkNum;
                            Int64.TryParse(checkstr, out checkNum);
                            Int64 rulenum;
                            Int64.TryParse(rulestr, out rulenum);

                            endCheck = (checkNum >= rulenum);
                        }
                        // A failed numeric run ends the loop at once, and later positions are not
                        // examined.
                        returnVal = endCheck;
                        if (returnVal == false)
                        {
                            break;
                        }
                    }
                    else if (IsComparableChar(stringToCheck[j]))
                    {
                        // A '?' in the rule skips a value letter or digit at that position.
                        if (matchRuleString[j] == '?')
                        {
                            continue;
                        }
                        else	//' Alphabetical Decision if greater or not based on ASCII value
                        {
                            if (IsComparableChar(stringToCheck[j]))
                            {
                                // A value letter must have the same case as the rule letter and be
                                // at or above it by character code; a value digit against a rule
                                // letter, or letters of mixed case, fail.
                                if (
                                ((Convert.ToInt16(stringToCheck[j]) >= Convert.ToInt16('A')) &&
                                (Convert.ToInt16(stringToCheck[j]) <= Convert.ToInt16('Z')) &&
                                (Convert.ToInt16(matchRuleString[j]) >= Convert.ToInt16('A')) &&
                                (Convert.ToInt16(matchRuleString[j]) <= Convert.ToInt16('Z')) &&
                                (Convert.ToInt16(stringToCheck[j]) >= Convert.ToInt16(matchRuleString[j])))

                                ||

                                ((Convert.ToInt16(stringToCheck[j]) >= Convert.ToInt16('a')) &&
                                (Convert.ToInt16(stringToCheck[j]) <= Convert.ToInt16('z')) &&
                                (Convert.ToInt16(matchRuleString[j]) >= Convert.ToInt16('a')) &&
                                (Convert.ToInt16(matchRuleString[j]) <= Convert.ToInt16('z')) &&
                                (Convert.ToInt16(stringToCheck[j]) >= Convert.ToInt16(matchRuleString[j])))

                                ||

                                ((Convert.ToInt16(stringToCheck[j]) >= Convert.ToInt16('0')) &&
                                (Convert.ToInt16(stringToCheck[j]) <= Convert.ToInt16('9')) &&
                                (Convert.ToInt16(matchRuleString[j]) >= Convert.ToInt16('0')) &&
                                (Convert.ToInt16(matchRuleString[j]) <= Convert.ToInt16('9')) &&
                                (Convert.ToInt16(stringToCheck[j]) >= Convert.ToInt16(matchRuleString[j])))
                                )
                                {
                                    continue;
                                }
                                else
                                {
                                    returnVal = false;
                                    break;
                                }
                            }
                            else
                            {
                                returnVal = false;
                                break;
                            }
                        }
                    }
                    else
                    {
                        // Where the value character is not an ASCII letter or digit, the rule must
                        // hold the same character, so separators must line up and a rule '?' at
                        // that position does not match.
                        if (stringToCheck[j] != matchRuleString[j])	//'if main character doesnt match then definitaly not there, else continue;
                        {
                            returnVal = false;
                            break;
                        }
                        else
                        {
                            continue;
                        }
                    }
                }
            }
            return returnVal;
        }

        /// <summary>
        /// Mirrors IsGTE with every comparison reversed: the same length rule applies, digit runs
        /// are compared as numbers with &lt;=, letters are compared within the same case, and other
        /// characters must match exactly. For rule "50-Z?" and value "49-Q1", 49 &lt;= 50, '-'
        /// equals '-', 'Q' &lt;= 'Z' and '?' skips '1', giving true.
        /// </summary>
        public static Boolean IsLTE(string stringToCheck, string matchRuleString)
        {
            //?  Used to denote any single character 

            Boolean returnVal = false;


            // 08/09/03 This is special. ? here means ignore.

            matchRuleString = matchRuleString.Replace("&", "?");



            if (stringToCheck.Length == matchRuleString.Length)
            {
                returnVal = true;

                for (int j = 0; j < stringToCheck.Length; j++)
                {
                    if (IsNumericChar(matchRuleString[j]))
                    {
                        Boolean endCheck = false;


                        string rulestr = matchRuleString[j].ToString();
                        string checkstr = stringToCheck[j].ToString();

                        // Collects the same digit run as IsGTE does; a run ends at the last
                        // position or at the first non-digit in the rule.
                        while ((j < stringToCheck.Length - 1) && (IsNumericChar(matchRuleString[j + 1])))
                        {
                            rulestr += matchRuleString[j + 1].ToString();
                            checkstr += stringToCheck[j + 1].ToString();
                            j += 1;
                        }

                        if (IsNumeric(checkstr))
                        {
                            Int64 checkNum, rulenum;
                            Int64.TryParse(checkstr, out checkNum);
                            Int64.TryParse(rulestr, out rulenum);

                            endCheck = (checkNum <= rulenum);
                        }
                        returnVal = endCheck;
                        if (returnVal == false)
                        {
                            break;
                        }
                    }

                    else if (IsComparableChar(stringToCheck[j]))
                    {
                        if (matchRuleString[j] == '?')
                        {
                            continue;
                        }
                        else	//' Alphabetical Decision if greater or not based on ASCII value
                        {
                            if (IsComparableChar(stringToCheck[j]))
                            {
                                if (
                                ((Convert.ToInt16(stringToCheck[j]) >= Convert.ToInt16('A')) &&
                                (Convert.ToInt16(stringToCheck[j]) <= Convert.ToInt16('Z')) &&
                                (Convert.ToInt16(matchRuleString[j]) >= Convert.ToInt16('A')) &&
                                (Convert.ToInt16(matchRuleString[j]) <= Convert.ToInt16('Z')) &&
                                (Convert.ToInt16(stringToCheck[j]) <= Convert.ToInt16(matchRuleString[j])))

                                ||

                                ((Convert.ToInt16(stringToCheck[j]) >= Convert.ToInt16('a')) &&
                                (Convert.ToInt16(stringToCheck[j]) <= Convert.ToInt16('z')) &&
                                (Convert.ToInt16(matchRuleString[j]) >= Convert.ToInt16('a')) &&
                                (Convert.ToInt16(matchRuleString[j]) <= Convert.ToInt16('z')) &&
                                (Convert.ToInt16(stringToCheck[j]) <= Convert.ToInt16(matchRuleString[j])))


                                ||

                                ((Convert.ToInt16(stringToCheck[j]) >= Convert.ToInt16('0')) &&
                                (Convert.ToInt16(stringToCheck[j]) <= Convert.ToInt16('9')) &&
                                (Convert.ToInt16(matchRuleString[j]) >= Convert.ToInt16('0')) &&
                                (Convert.ToInt16(matchRuleString[j]) <= Convert.ToInt16('9')) &&
                                (Convert.ToInt16(stringToCheck[j]) <= Convert.ToInt16(matchRuleString[j])))
                                )
                                {
                                    continue;
                                }
                                else
                                {
                                    returnVal = false; break;
                                }
                            }
                            else
                            {
                                returnVal = false;
                                break;
                            }
                        }
                    }
                    else
                    {
                        if (stringToCheck[j] != matchRuleString[j])	//'if main character doesnt match then definitaly not there, else continue;
                        {
                            returnVal = false;
                            break;
                        }
                        else
                        {
                            continue;
                        }
                    }
                }
            }

            return returnVal;
        }
    }
}

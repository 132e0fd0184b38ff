/*
 * Accepts a value that lies between two bounds written as "from TO to", comparing segment by
 * segment. The bounds and the value are each cut into segments at every character that is not a
 * letter, digit or '?', and each bound segment is checked against the value segment at the same
 * position; all of them must hold.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace Evdavia.NET.ReportingTrees
{

    /// This is the match rule implementation class for the matchrule: matchruleLHS TO matchrulRHS
    internal class RangeMatchRule : IMatchRule
    {
         string LHS
        {
            get
            {
                // The bounds are the text before the first " TO " and the text right after it,
                // found without regard to case; anything after a second " TO " is ignored.
                string s = Regex.Split(this.MatchRuleString, " TO ", RegexOptions.IgnoreCase)[0];
                if (!string.IsNullOrEmpty(s))
                {
                    s = s.Trim();
                }
                return s;
            }
        }

         string RHS
        {
            get
            {
                string s = Regex.Split(this.MatchRuleString, " TO ", RegexOptions.IgnoreCase)[1];
                if (!string.IsNullOrEmpty(s))
                {
                    s = s.Trim();
                }
                return s; 
            }
        }
        public string MatchRuleString { get; set; }

        public bool IsMatch(string stringToCheck)
        {

            return IsRangeMatch(stringToCheck, LHS, RHS);
        }

        /// <summary>
        /// Gets the segments from a string (that will be used as doing a range match on it.
        /// Mostly account numbers)
        /// </summary>
        /// <param name="accountNumber">the string to break into segments</param>
        /// <returns>list of segments each established by boundaries of being split by a non alphanumeric character</returns>
        private List<string> GetSegments(string accountNumber)
        {
            List<string> segmentList = new List<String>();

            StringBuilder sb = new StringBuilder();

            

            if (!string.IsNullOrEmpty(accountNumber))
            {
                int indexBeingProcessed = accountNumber.Length - 1;

                for (int i = 0; i <= indexBeingProcessed; i++)
                {
                    // A separator always closes the current segment, even an empty one, so
                    // "10--20" gives "10", "" and "20", while a trailing separator adds nothing.
                    if (char.IsLetterOrDigit(accountNumber[i]) || accountNumber[i] == '?')
                    {
                        sb.Append(accountNumber, i, 1);
                    }
                    else
                    {
                        segmentList.Add(sb.ToString());
                        sb.Length = 0;
                    }//else
                }

                if (sb.Length > 0)
                {
                    segmentList.Add(sb.ToString());
                }
            }

            return segmentList;


        }




        private bool IsRangeMatch(string accountNumber, string rangeFrom, string rangeTo)
        {
            if ((string.IsNullOrEmpty(accountNumber)) || (string.IsNullOrEmpty(rangeFrom)) || (string.IsNullOrEmpty(rangeTo)))
            {
                return false;
            }


            bool returnVal = false;


            List<string> accountNumberSegments = GetSegments(accountNumber);
            List<string> rangeFromSegments = GetSegments(rangeFrom);
            List<string> rangeToSegments = GetSegments(rangeTo);

            // Both bounds need the same number of segments and the value needs at least that many;
            // extra trailing value segments are ignored, so "4000-100 TO 4999-199" accepts
            // "4500-150-X".
            if (rangeFromSegments.Count != rangeToSegments.Count)
            {
                return false;
            }

            if (accountNumberSegments.Count < rangeFromSegments.Count)
            {
                return false;
            }


            returnVal = true;
            // Segments are checked from last to first, and the first failing segment returns
            // false.
            for (int counter = rangeFromSegments.Count - 1; counter >= 0; counter--)
            {
                returnVal = returnVal && (IsSegmentRangeMatch(accountNumberSegments[counter], rangeFromSegments[counter], rangeToSegments[counter]));
                if (!returnVal)
                {
                    return returnVal;
                }

            }


            return returnVal;
        }


        private bool IsSegmentRangeMatch(string accountSegment, string fromSegment, string toSegment)
        {

            // An empty segment, such as one made by two separators in a row, never matches.
            if ((string.IsNullOrEmpty(accountSegment)) || (string.IsNullOrEmpty(fromSegment)) || (string.IsNullOrEmpty(toSegment)))
            {
                return false;
            }


            // The bound and value segments must all have the same length, which makes the ordinal
            // comparison below a character-by-character one in which digits sort before letters.
            if (fromSegment.Length != toSegment.Length)
            {
                return false;
            }

            if (accountSegment.Length != fromSegment.Length)
            {
                return false;
            }


            // Case is ignored by upper-casing, and '?' widens a bound, becoming '0' in the lower
            // bound and 'Z' in the upper, so "4?? TO 4??" accepts "4A1" and "400" but not "5A1".
            if ((string.CompareOrdinal(accountSegment.ToUpper(), fromSegment.Replace("?", "0").ToUpper()) >= 0) &&
                (string.CompareOrdinal(accountSegment.ToUpper(), toSegment.Replace("?", "Z").Replace("&", "Z").ToUpper()) <= 0))
            {
                return true;
            }


            return false;

        } //method

    }

    }

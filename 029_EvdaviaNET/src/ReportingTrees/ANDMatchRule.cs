/*
 * Matches a value only when every part of the rule string, split at each case-insensitive " AND ",
 * matches it as a simple pattern; for example "1* AND ??00" matches "1200" but not "1250".
 */
using System;
using System.Text.RegularExpressions;

namespace Evdavia.NET.ReportingTrees
{
    internal class ANDMatchRule : IMatchRule
    {
        public string MatchRuleString { get; set; }

        private string LHS
        {
            get { string s = Regex.Split(this.MatchRuleString, " AND ", RegexOptions.IgnoreCase)[0]; if (!string.IsNullOrEmpty(s)) { s = s.Trim(); } return s; }
        }
        private string RHS
        {
            get { string s = Regex.Split(this.MatchRuleString, " AND ", RegexOptions.IgnoreCase)[1]; if (!string.IsNullOrEmpty(s)) { s = s.Trim(); } return s; }
        }
        public bool IsMatch(string stringToCheck)
        {
            // Every part must match the whole value as a simple pattern, for example "1*" and
            // "*0" both match "1200".
            foreach (string part in Regex.Split(this.MatchRuleString, " AND ", RegexOptions.IgnoreCase))
            {
                // An empty part, as from a trailing " AND ", never matches, so the whole rule then
                // fails.
                if (!MatchUtilities.IsSimpleMatch(stringToCheck, part.Trim())) { return false; }
            }
            return true;
        }

    }

    }

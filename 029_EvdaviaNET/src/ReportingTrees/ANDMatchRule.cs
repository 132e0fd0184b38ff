using System;
using System.Text.RegularExpressions;

namespace Evdavia.NET.ReportingTrees
{
    internal class ANDMatchRule : IMatchRule
    {
        public string MatchRuleString { get; set; }

        /// <summary>
        /// Only the text before the first " AND " and the text after it are used; any further " AND
        /// " parts are ignored.
        /// </summary>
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
            // Both sides must match the whole value as simple patterns, for example "1*" and "*0"
            // both match "1200".
            return MatchUtilities.IsSimpleMatch(stringToCheck, LHS) && MatchUtilities.IsSimpleMatch(stringToCheck, RHS);
        }

    }

    }

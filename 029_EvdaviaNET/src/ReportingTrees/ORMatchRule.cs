using System;
using System.Text.RegularExpressions;

namespace Evdavia.NET.ReportingTrees
{
    internal class ORMatchRule : IMatchRule
    {
        private string LHS
        {
            // The parts before and after the first " OR ".
            get { string s = Regex.Split(this.MatchRuleString, " OR ", RegexOptions.IgnoreCase)[0]; if (!string.IsNullOrEmpty(s)) { s = s.Trim(); } return s; }
        }
        private string RHS
        {
            get { string s = Regex.Split(this.MatchRuleString, " OR ", RegexOptions.IgnoreCase)[1]; if (!string.IsNullOrEmpty(s)) { s = s.Trim(); } return s; }
        }
        public string MatchRuleString
        {
            get;
            set;
        }
        public bool IsMatch(string stringToCheck)
        {
            // Any alternative matching as a simple pattern is enough.
            foreach (string part in Regex.Split(this.MatchRuleString, " OR ", RegexOptions.IgnoreCase))
            {
                if (MatchUtilities.IsSimpleMatch(stringToCheck, part.Trim())) { return true; }
            }
            return false;
        }


    }
    }

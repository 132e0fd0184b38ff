using System;
using System.Text.RegularExpressions;

namespace Evdavia.NET.ReportingTrees
{
    internal class ORMatchRule : IMatchRule
    {
        private string LHS
        {
            // Only the parts before and after the first " OR " are used; later ones are dropped.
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
            // Either side matching as a simple pattern is enough.
            return (MatchUtilities.IsSimpleMatch(stringToCheck, LHS) || MatchUtilities.IsSimpleMatch(stringToCheck, RHS));
        }


    }
    }

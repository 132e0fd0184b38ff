namespace Evdavia.NET.ReportingTrees
{
    /// This is an implementation class for the SimpleMatchRule
    internal class SimpleMatchRule : IMatchRule
    {
        public string MatchRuleString { get; set; }
        public bool IsMatch(string stringToCheck)
        {
            // A simple rule is a single pattern with '?' and at most one trailing '*'.
            return MatchUtilities.IsSimpleMatch(stringToCheck, this.MatchRuleString);
        }
    }

      
}

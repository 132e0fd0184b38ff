namespace Evdavia.NET.ReportingTrees
{
    /// This is the public interface for the match rules used by reporting tree entities
    public interface IMatchRule
    {
        /// <summary>
        /// The raw rule text from which each rule takes its pattern or its two sides.
        /// </summary>
        string MatchRuleString { get; set; }
        /// <summary>
        /// True when the given account value meets the rule.
        /// </summary>
        bool IsMatch(string stringToCheck);
    }
}

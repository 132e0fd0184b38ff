/*
 * Holds the outcome of one pattern-match attempt. Parse reads AteSomething to see whether it
 * matched, and AtePortion.Count to know how many tokens to skip.
 */
namespace SQL_Planner
{
    using System.Collections.Generic;
    using SQL_Planner.Interfaces;

    public class PatternEatResult
    {
        public ISQLPatternEater PatternEater { get; set; }
        public List<ISQLEater> OriginalBeforEat { get; set; }
        public List<ISQLEater> Remaining { get; set; }
        public List<ISQLEater> AtePortion { get; set; }
        public bool AteSomething { get; set; }

        public PatternEatResult()
        {
        }

    }
}

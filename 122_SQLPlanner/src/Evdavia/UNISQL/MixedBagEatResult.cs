/*
 * Holds the outcome of matching a set of ISQLEater items: whether it matched, the matched parts,
 * and which eaters were consumed or left remaining.
 */
using SQL_Planner.Interfaces;
using System.Collections.Generic;

namespace Evdavia.UNISQL
{
    public class MixedBagEatResult
    {
        public bool IsMatch { get; set; }

        public List<object> MatchParts { get; set; }

        public List<ISQLEater> Consumed { get; set; }

        public List<ISQLEater> Remaining { get; set; }

        /// <summary>
        /// The lists start empty rather than null.
        /// </summary>
        public MixedBagEatResult()
        {
            Consumed = new List<ISQLEater>();
            Remaining = new List<ISQLEater>();
            MatchParts = new List<object>();
        }
    }
}

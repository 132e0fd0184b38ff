/*
 * Holds the outcome of matching a sequence of ISQLEater items: a match flag, the items consumed,
 * the items left over, and the collected match parts.
 */
using SQL_Planner.Interfaces;
using System;
using System.Collections.Generic;

namespace Evdavia.UNISQL
{
    public class MixedBagEatResult
    {
        public bool IsMatch { get; set; }
        public List<ISQLEater> Consumed { get; set; }
        public List<ISQLEater> Remaining { get; set; }

        public List<Object> MatchParts { get; set; }

        /// <summary>
        /// Starts all three lists empty, so callers can add to them without checking for null.
        /// </summary>
        public MixedBagEatResult()
        {
            Consumed = new List<ISQLEater>();
            Remaining = new List<ISQLEater>();
            MatchParts = new List<Object>();
        }
    }
}

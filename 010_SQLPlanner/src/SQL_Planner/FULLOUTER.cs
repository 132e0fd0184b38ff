/*
 * An ISQLEater that never parses text itself: TryEat always throws, so only its settable
 * AtePortion and AteResult carry data.
 */
using System;
using SQL_Planner.Interfaces;

namespace SQL_Planner;

internal class FULLOUTER : ISQLEater
{
    #region ISQLEater Members

    public string AtePortion { get; set; }

    public EatResult AteResult { get; set; }

    public EatResult TryEat(string SQLDinner)
    {
        throw new Exception("I cannot eat any SQL dinner directly");
    }

    #endregion
}

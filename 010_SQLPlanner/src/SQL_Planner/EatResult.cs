/*
 * Result of one string-eating attempt: eater, eaten text, success flag, OriginalBeforeEatPtr.
 */
namespace SQL_Planner;

public class EatResult
{
    public SQL_Planner.Interfaces.ISQLEater Eater { get; set; }
    public string AtePortion { get; set; }
    public bool AteSomething { get; set; }

    public int OriginalBeforeEatPtr { get; set; }
}

/*
 * Internal type holding only a private Name, settable only inside the class.
 */
namespace SQL_Planner;

internal class Field
{
    private string Name { get; set; }
}

/*
 * Declares a SELECT field contract exposing a readable and writable alias.
 */
namespace Evdavia.UNISQL.Interfaces
{
    public interface ILiteralSELECTField
    {
        string Alias { set; get; }
    }
}

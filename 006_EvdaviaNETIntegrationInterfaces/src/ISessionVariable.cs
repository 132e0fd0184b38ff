/*
 * A named string value, with a flag for whether it appears as a system variable.
 */
namespace Evdavia.NET.Integration.Interfaces
{
    public interface ISessionVariable
    {
        string Name { get; set; }
        string Value { get; set; }
        bool VisibleAsSystemVariable { get; set; }
    }
}

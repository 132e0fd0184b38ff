/*
 * Names one database entity and supplies the script that creates it.
 */
namespace Evdavia.NET.Integration.Interfaces
{
    public interface IEntitySpecifier
    {
        string Name { get; }
        string CreationScript { get; }
    }
}

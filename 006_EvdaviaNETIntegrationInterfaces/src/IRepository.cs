/*
 * Gives the repository path and the metadata and templates CAB locations.
 */
namespace Evdavia.NET.Integration.Interfaces
{
    public interface IRepository
    {
        string Path { get; }
        string MetaDataCAB { get; }
        string TemplatesCAB { get; }
    }
}

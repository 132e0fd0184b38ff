/*
 * Pairs a resource key with the string that replaces that resource.
 */
namespace Evdavia.NET.Integration.Interfaces
{
    public interface IResourceOverrider
    {
        string ResourceKey { get; set; }
        string ResourceString { get; set; }
    }
}

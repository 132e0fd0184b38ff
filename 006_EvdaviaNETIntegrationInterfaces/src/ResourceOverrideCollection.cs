/*
 * Keys each overrider by its ResourceKey, so lookups go by key; adding a second item with the same
 * key throws an ArgumentException.
 */
using System.Collections.ObjectModel;

namespace Evdavia.NET.Integration.Interfaces
{
    public class ResourceOverrideCollection : KeyedCollection<string, IResourceOverrider>
    {
        protected override string GetKeyForItem(IResourceOverrider item)
        {
            return item.ResourceKey;
        }
    }
}

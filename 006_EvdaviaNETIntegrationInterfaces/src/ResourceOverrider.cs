/*
 * Plain holder of a key and its replacement string, implementing IResourceOverrider and filled by
 * its constructor.
 */
namespace Evdavia.NET.Integration.Interfaces
{
    public class ResourceOverrider : IResourceOverrider
    {
        public ResourceOverrider(string ResourceKey, string ResourceString)
        {
            this.ResourceKey = ResourceKey;
            this.ResourceString = ResourceString;
        }

        ~ResourceOverrider()
        {
        }

        #region IResourceOverrider Members
        /// <summary>
        /// Changing ResourceKey after the item is in a ResourceOverrideCollection leaves it stored
        /// under its old key, because the collection reads the key only when the item is added.
        /// </summary>
        public string ResourceKey { get; set; }

        public string ResourceString { get; set; }
        #endregion
    }
}

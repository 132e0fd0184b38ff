/*
 * Deserialized lookup entry from the JSON: a match string and the name it maps to.
 */
namespace PackageTrack
{
    using Newtonsoft.Json;
    public class LookupJsonClass
    {
        [JsonProperty(PropertyName = "matches")]
        public string Matches { get; set; }
        [JsonProperty(PropertyName = "name")]
        public string Name { get; set; }
    }
}

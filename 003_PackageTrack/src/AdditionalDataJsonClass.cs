/*
 * Deserialized form of an "additional" JSON entry: a display name, the regex group it reads from,
 * and its lookup entries.
 */
namespace PackageTrack
{
    using Newtonsoft.Json;
    using System.Collections.Generic;
    using System.Linq;
    public class AdditionalDataJsonClass
    {
        [JsonProperty(PropertyName = "name")]
        public string Name { get; set; }
        [JsonProperty(PropertyName = "regex_group_name")]
        public string RegexGroupName { get; set; }

        [JsonProperty(PropertyName = "lookup")]
        public List<LookupJsonClass> Lookup { get; set; }
    }
}

/*
 * Prepend rule from the JSON: when MatchesRegex matches the serial number, Content is put in front
 * of it.
 */
namespace PackageTrack
{
    using Newtonsoft.Json;

    public class PrependIfJsonClass
    {
        [JsonProperty(PropertyName = "matches_regex")]
        public string MatchesRegex { get; set; }
        [JsonProperty(PropertyName = "content")]
        public string Content { get; set; }
    }

}

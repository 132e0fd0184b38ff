/*
 * Checksum settings from the JSON. ParseCheckDigitAlgo picks the algorithm by Name and reads only
 * the fields that algorithm takes; missing integers deserialize as 0 and missing weightings as
 * null.
 */
namespace PackageTrack
{
    using System.Collections.Generic;
    using Newtonsoft.Json;

    public class CheckumJsonClass
    {
        [JsonProperty(PropertyName = "name")]
        public string Name { get; set; }
        [JsonProperty(PropertyName = "evens_multiplier")]
        public int EvensMultiplier { get; set; }
        [JsonProperty(PropertyName = "odds_multiplier")]
        public int OddsMultiplier { get; set; }
        [JsonProperty(PropertyName = "weightings")]
        public List<int> Weightings { get; set; }
        [JsonProperty(PropertyName = "modulo1")]
        public int Modulo1 { get; set; }
        [JsonProperty(PropertyName = "modulo2")]
        public int Modulo2 { get; set; }
    }

}

/*
 * Valid and invalid sample tracking numbers listed in the JSON; GetCarriers copies them onto
 * CarrierBase.TestNumbers.
 */
namespace PackageTrack
{
    using Newtonsoft.Json;
    using System.Collections.Generic;
    public class TestNumbersJsonClass
    {
        [JsonProperty(PropertyName = "valid")]
        public List<string> Valid { get; set; }
        [JsonProperty(PropertyName = "invalid")]
        public List<string> Invalid { get; set; }
    }
}

/*
 * Top-level object of each embedded carrier JSON resource: the carrier name, its code, and the
 * tracking-number definitions that CarrierBase flattens into separate carriers.
 */
namespace PackageTrack
{
    using Newtonsoft.Json;
    using System.Collections.Generic;

    public class CarrierJsonClass
    {
        [JsonProperty(PropertyName = "name")]
        public string Name { get; set; }
        [JsonProperty(PropertyName = "courier_code")]
        public string CarrierCode { get; set; }
        [JsonProperty(PropertyName = "tracking_numbers")]
        public List<CarrierDataJsonClass> TrackingNumbers { get; set; }
    }
}

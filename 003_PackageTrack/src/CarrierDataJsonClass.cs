/*
 * Deserialized form of one tracking-number definition inside a carrier's JSON: its name, tracking
 * URL template, regex fragments, validation rules, test numbers and additional data.
 */
namespace PackageTrack
{
    using Newtonsoft.Json;
    using System.Collections.Generic;

    public class CarrierDataJsonClass
    {
        [JsonProperty(PropertyName = "name")]
        public string Name { get; set; }
        [JsonProperty(PropertyName = "tracking_url")]
        public string TrackingUrl { get; set; }
        [JsonProperty(PropertyName = "regex")]
        public List<string> Regex { get; set; }
        [JsonProperty(PropertyName = "validation")]
        public CarrierValidationJsonClass Validation { get; set; }
        [JsonProperty(PropertyName = "test_numbers")]
        public TestNumbersJsonClass TestNumbers { get; set; }
        [JsonProperty(PropertyName = "additional")]
        public List<AdditionalDataJsonClass> Additional { get; set; }

        /// <summary>
        /// Not read from the JSON; GetCarrierDataJson fills it with the enclosing carrier's name.
        /// </summary>
        public string ParentName { get; set; }
    }
}

/*
 * Groups the checksum settings and the optional serial-number format that CarrierBase turns into
 * an algorithm and a parser.
 */
namespace PackageTrack
{
    using Newtonsoft.Json;
    public class CarrierValidationJsonClass
    {
        [JsonProperty(PropertyName = "checksum")]
        public CheckumJsonClass Checksum { get; set; }
        [JsonProperty(PropertyName = "serial_number_format")]
        public SerialNumberFormatJsonClass SerialNumberFormat { get; set; }
    }
}

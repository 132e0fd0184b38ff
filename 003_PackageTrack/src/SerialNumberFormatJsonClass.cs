/*
 * Optional serial-number format whose only setting is the prepend rule.
 */
namespace PackageTrack
{
    using Newtonsoft.Json;
    public class SerialNumberFormatJsonClass
    {
        [JsonProperty(PropertyName = "prepend_if")]
        public PrependIfJsonClass PrependIf { get; set; }
    }
}

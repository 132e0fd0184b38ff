/*
 * Receives the status endpoint's JSON body via Newtonsoft.Json. The attribute names map BpId to
 * CustomerId and SerialNumber to SerialNo, while the other four properties match their JSON names.
 */
using Newtonsoft.Json;

namespace Sage.PaymentCenter
{
    public class MerchantStatusResult
    {
        [JsonProperty(PropertyName = "BpId")]
        public string CustomerId { get; set; }
        [JsonProperty(PropertyName = "SerialNumber")]
        public string SerialNo { get; set; }
        [JsonProperty(PropertyName = "FederalTaxId")]
        public string FederalTaxId { get; set; }
        [JsonProperty(PropertyName = "Status")]
        public string Status { get; set; }
        [JsonProperty(PropertyName = "GatewayId")]
        public string GatewayId { get; set; }
        [JsonProperty(PropertyName = "GatewayKey")]
        public string GatewayKey { get; set; }
    }
}

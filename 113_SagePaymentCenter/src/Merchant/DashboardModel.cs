/*
 * Carries two required string fields that ModelEncryptor.Encode emits under the keys "t" and "m".
 */
namespace Sage.PaymentCenter.Merchant
{
    public class DashboardModel
    {
        [ModelField(Key = "t", Required = true)]
        public string AccessToken { get; set; }
        [ModelField(Key = "m", Required = true)]
        public string GatewayId { get; set; }
    }
}

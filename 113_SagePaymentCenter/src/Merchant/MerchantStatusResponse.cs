/*
 * Holds a status call's HTTP code, token and parsed status, with defaults that keep ApiToken and
 * MerchantStatus non-null when nothing is assigned.
 */
namespace Sage.PaymentCenter.Merchant
{
    public class MerchantStatusResponse
    {
        public MerchantStatusResponse()
        {
            ApiToken = string.Empty;
            MerchantStatus = new MerchantStatusResult();
        }

        public int StatusCode { get; set; }
        
        public string ApiToken { get; set; }
        
        public MerchantStatusResult MerchantStatus { get; set; }
    }
}

/*
 * Holds a product id and an expiry date, defaulting to an empty id and today's date at midnight.
 */
using System;

namespace PelvaNia.AT_AU.Util
{
    public class SubscriptionParms
    {
        public SubscriptionParms()
        {
            productid = string.Empty;
            expirydate = DateTime.Today;
        }
        public string productid { set; get; }
        public DateTime expirydate { set; get; }
    }
}

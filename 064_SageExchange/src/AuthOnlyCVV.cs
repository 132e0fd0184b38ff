/*
 * Holds the inputs of one authorization-only card request with CVV as public string fields; the
 * vault service's authorization method reads each field and passes them positionally to the
 * bankcard web service.
 */
namespace Sage.Exchange
{
    public class AuthOnlyCVV
    {
        /// <summary>
        /// ID and Key fill the leading positions that M_ID and M_KEY fill in the other vault calls.
        /// </summary>
        public string ID;
        public string Key;
        public string Name;
        public string Address;
        public string City;
        public string State;
        public string Zip;
        public string Country;
        public string Email;
        public string GUID;
        public string CustomerNumber;
        /// <summary>
        /// Amount, Shipping and Tax are strings, so no numeric format is checked before sending.
        /// </summary>
        public string Amount;
        public string Shipping;
        public string Tax;
        public string OrderNumber;
        public string Telephone;
        public string Fax;
        public string ShipName;
        public string ShipAddress;
        public string ShipCity;
        public string ShipState;
        public string ShipZip;
        public string ShipCountry;
        public string CVV;
    }
}

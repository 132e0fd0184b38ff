namespace wsVault.net.sagepayments.www
{
    using System.Data;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;

    /// <summary>
    /// Proxy of the vault web service that stores card, check and free data under a GUID. Its
    /// address comes from the setting wsVault_net_sagepayments_www_wsVault.
    /// </summary>
    [WebServiceBinding(Name = "wsVaultSoap", Namespace = Ns)]
    public class wsVault : SoapHttpClientProtocol
    {
        internal const string Ns = "https://www.sagepayments.net/web_services/wsVault/wsVault";

        public wsVault()
        {
            this.Url = global::wsVault.Properties.Settings.Default.wsVault_net_sagepayments_www_wsVault;
        }

        [SoapDocumentMethod(Ns + "/DELETE_DATA", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public bool DELETE_DATA(string M_ID, string M_KEY, string GUID) => (bool)Invoke("DELETE_DATA", new object[] { M_ID, M_KEY, GUID })[0];

        [SoapDocumentMethod(Ns + "/INSERT_BULK_DATA", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public BULK_RESULT[] INSERT_BULK_DATA(string M_ID, string M_KEY, string[] DATA) => (BULK_RESULT[])Invoke("INSERT_BULK_DATA", new object[] { M_ID, M_KEY, DATA })[0];

        [SoapDocumentMethod(Ns + "/INSERT_CREDIT_CARD_DATA", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public DataSet INSERT_CREDIT_CARD_DATA(string M_ID, string M_KEY, string CARDNUMBER, string EXPIRATION_DATE) => (DataSet)Invoke("INSERT_CREDIT_CARD_DATA", new object[] { M_ID, M_KEY, CARDNUMBER, EXPIRATION_DATE })[0];

        [SoapDocumentMethod(Ns + "/INSERT_DATA", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public string INSERT_DATA(string M_ID, string M_KEY, string DATA) => (string)Invoke("INSERT_DATA", new object[] { M_ID, M_KEY, DATA })[0];

        [SoapDocumentMethod(Ns + "/INSERT_VIRTUAL_CHECK_DATA", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public DataSet INSERT_VIRTUAL_CHECK_DATA(string M_ID, string M_KEY, string ROUTING_NUMBER, string ACCOUNT_NUMBER, string C_ACCT_TYPE) => (DataSet)Invoke("INSERT_VIRTUAL_CHECK_DATA", new object[] { M_ID, M_KEY, ROUTING_NUMBER, ACCOUNT_NUMBER, C_ACCT_TYPE })[0];

        [SoapDocumentMethod(Ns + "/SELECT_BULK_DATA", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public BULK_RESULT[] SELECT_BULK_DATA(string M_ID, string M_KEY, string[] GUID) => (BULK_RESULT[])Invoke("SELECT_BULK_DATA", new object[] { M_ID, M_KEY, GUID })[0];

        [SoapDocumentMethod(Ns + "/SELECT_DATA", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public string SELECT_DATA(string M_ID, string M_KEY, string GUID) => (string)Invoke("SELECT_DATA", new object[] { M_ID, M_KEY, GUID })[0];

        [SoapDocumentMethod(Ns + "/UPDATE_CREDIT_CARD_DATA", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public DataSet UPDATE_CREDIT_CARD_DATA(string M_ID, string M_KEY, string GUID, string CARDNUMBER, string EXPIRATION_DATE) => (DataSet)Invoke("UPDATE_CREDIT_CARD_DATA", new object[] { M_ID, M_KEY, GUID, CARDNUMBER, EXPIRATION_DATE })[0];

        [SoapDocumentMethod(Ns + "/UPDATE_CREDIT_CARD_EXPIRATION_DATE", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public DataSet UPDATE_CREDIT_CARD_EXPIRATION_DATE(string M_ID, string M_KEY, string GUID, string EXPIRATION_DATE) => (DataSet)Invoke("UPDATE_CREDIT_CARD_EXPIRATION_DATE", new object[] { M_ID, M_KEY, GUID, EXPIRATION_DATE })[0];

        [SoapDocumentMethod(Ns + "/UPDATE_DATA", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public bool UPDATE_DATA(string M_ID, string M_KEY, string GUID, string DATA) => (bool)Invoke("UPDATE_DATA", new object[] { M_ID, M_KEY, GUID, DATA })[0];

        [SoapDocumentMethod(Ns + "/UPDATE_VIRTUAL_CHECK_DATA", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public DataSet UPDATE_VIRTUAL_CHECK_DATA(string M_ID, string M_KEY, string GUID, string ROUTING_NUMBER, string ACCOUNT_NUMBER, string C_ACCT_TYPE) => (DataSet)Invoke("UPDATE_VIRTUAL_CHECK_DATA", new object[] { M_ID, M_KEY, GUID, ROUTING_NUMBER, ACCOUNT_NUMBER, C_ACCT_TYPE })[0];

        [SoapDocumentMethod(Ns + "/VERIFY_SERVICE", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public bool VERIFY_SERVICE(string M_ID, string M_KEY) => (bool)Invoke("VERIFY_SERVICE", new object[] { M_ID, M_KEY })[0];
    }

    /// <summary>
    /// Outcome of one entry of a bulk vault call.
    /// </summary>
    [XmlType(Namespace = wsVault.Ns)]
    public class BULK_RESULT
    {
        public bool SUCCESS;
        public string GUID;
        public string DATA;
    }
}

namespace wsVault.net.sagepayments.gateway
{
    using System.Data;
    using System.Web.Services;
    using System.Web.Services.Protocols;

    /// <summary>
    /// Proxy of the vault's bankcard web service. Its address comes from the setting
    /// wsVault_net_sagepayments_gateway_wsVaultBankcard.
    /// </summary>
    [WebServiceBinding(Name = "wsVaultBankcardSoap", Namespace = Ns)]
    public class wsVaultBankcard : SoapHttpClientProtocol
    {
        private const string Ns = "https://gateway.sagepayments.net/web_services/wsVault/wsVaultBankcard";

        public wsVaultBankcard()
        {
            this.Url = global::wsVault.Properties.Settings.Default.wsVault_net_sagepayments_gateway_wsVaultBankcard;
        }

        [SoapDocumentMethod(Ns + "/VAULT_BANKCARD_AUTHONLY_CVV", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public DataSet VAULT_BANKCARD_AUTHONLY_CVV(string M_ID, string M_KEY, string C_NAME, string C_ADDRESS, string C_CITY, string C_STATE, string C_ZIP, string C_COUNTRY, string C_EMAIL, string GUID, string C_CUSTOMER_NUMBER, string T_AMT, string T_SHIPPING, string T_TAX, string T_ORDERNUM, string C_TELEPHONE, string C_FAX, string C_SHIP_NAME, string C_SHIP_ADDRESS, string C_SHIP_CITY, string C_SHIP_STATE, string C_SHIP_ZIP, string C_SHIP_COUNTRY, string C_CVV)
            => (DataSet)Invoke("VAULT_BANKCARD_AUTHONLY_CVV", new object[] { M_ID, M_KEY, C_NAME, C_ADDRESS, C_CITY, C_STATE, C_ZIP, C_COUNTRY, C_EMAIL, GUID, C_CUSTOMER_NUMBER, T_AMT, T_SHIPPING, T_TAX, T_ORDERNUM, C_TELEPHONE, C_FAX, C_SHIP_NAME, C_SHIP_ADDRESS, C_SHIP_CITY, C_SHIP_STATE, C_SHIP_ZIP, C_SHIP_COUNTRY, C_CVV })[0];
    }
}

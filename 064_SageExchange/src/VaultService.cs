/*
 * Wraps two generated SOAP client proxies, one for the data vault operations and one for bankcard
 * authorization. The constructor sets the process-wide TLS setting and then creates both proxies.
 * Every method forwards its arguments unchanged to one proxy and returns that proxy's result as it
 * is. No method validates input, catches exceptions or retries, so SOAP faults and network errors
 * reach the caller directly.
 */
using System.Data;
using System.Net;

using Sage.Exchange;

using wsVault.net.sagepayments.gateway;
using wsVault.net.sagepayments.www;

namespace Sage.Exchange
{
    public class VaultService
    {
        /// <summary>
        /// Each instance holds its own pair of proxies and reuses them for every call made on it.
        /// </summary>
        wsVault.net.sagepayments.gateway.wsVaultBankcard m_BankService;
        wsVault.net.sagepayments.www.wsVault m_SoapService;

        public VaultService()
        {
            // This assignment replaces the whole ServicePointManager protocol set for the process
            // rather than adding TLS 1.2, and it runs again on every construction.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            m_SoapService = new wsVault.net.sagepayments.www.wsVault();
            m_BankService = new wsVault.net.sagepayments.gateway.wsVaultBankcard();
        }

        public System.Data.DataSet VaultBankCardAuthOnlyCVV(AuthOnlyCVV parameter)
        {
            // Every argument is a string, so swapping two positions here compiles fine but
            // silently sends the wrong value, for example City in the State slot.
            return m_BankService.VAULT_BANKCARD_AUTHONLY_CVV(
                parameter.ID, parameter.Key, parameter.Name, parameter.Address,
                parameter.City, parameter.State, parameter.Zip, parameter.Country,
                parameter.Email, parameter.GUID, parameter.CustomerNumber,
                parameter.Amount, parameter.Shipping, parameter.Tax, parameter.OrderNumber,
                parameter.Telephone, parameter.Fax, parameter.ShipName, parameter.ShipAddress,
                parameter.ShipCity, parameter.ShipState, parameter.ShipZip,
                parameter.ShipCountry, parameter.CVV);

        }

        public bool DELETE_DATA(string M_ID, string M_KEY, string GUID)
        {
            return m_SoapService.DELETE_DATA(M_ID, M_KEY, GUID);
        }

        /// <summary>
        /// One string array goes out and the proxy's BULK_RESULT array comes back unchanged.
        /// </summary>
        public BULK_RESULT[] INSERT_BULK_DATA(string M_ID, string M_KEY, string[] DATA)
        {
            return m_SoapService.INSERT_BULK_DATA(M_ID, M_KEY, DATA);
        }

        public System.Data.DataSet INSERT_CREDIT_CARD_DATA(string M_ID, string M_KEY, string CARDNUMBER, string EXPIRATION_DATE)
        {
            return m_SoapService.INSERT_CREDIT_CARD_DATA(M_ID, M_KEY, CARDNUMBER, EXPIRATION_DATE);
        }

        public string INSERT_DATA(string M_ID, string M_KEY, string DATA)
        {
            return m_SoapService.INSERT_DATA(M_ID, M_KEY, DATA);
        }

        public System.Data.DataSet INSERT_VIRTUAL_CHECK_DATA(string M_ID, string M_KEY, string ROUTING_NUMBER, string ACCOUNT_NUMBER, string C_ACCT_TYPE)
        {
            return m_SoapService.INSERT_VIRTUAL_CHECK_DATA(M_ID, M_KEY, ROUTING_NUMBER, ACCOUNT_NUMBER, C_ACCT_TYPE);
        }

        public BULK_RESULT[] SELECT_BULK_DATA(string M_ID, string M_KEY, string[] GUID)
        {
            return m_SoapService.SELECT_BULK_DATA(M_ID, M_KEY, GUID);
        }

        /// <summary>
        /// SELECT_DATA reads back the string form of the data that INSERT_DATA and UPDATE_DATA
        /// handle.
        /// </summary>
        public string SELECT_DATA(string M_ID, string M_KEY, string GUID)
        {
            return m_SoapService.SELECT_DATA(M_ID, M_KEY, GUID);
        }

        public System.Data.DataSet UPDATE_CREDIT_CARD_DATA(string M_ID, string M_KEY, string GUID, string CARDNUMBER, string EXPIRATION_DATE)
        {
            return m_SoapService.UPDATE_CREDIT_CARD_DATA(M_ID, M_KEY, GUID, CARDNUMBER, EXPIRATION_DATE);
        }

        public System.Data.DataSet UPDATE_CREDIT_CARD_EXPIRATION_DATE(string M_ID, string M_KEY, string GUID, string EXPIRATION_DATE)
        {
            return m_SoapService.UPDATE_CREDIT_CARD_EXPIRATION_DATE(M_ID, M_KEY, GUID, EXPIRATION_DATE);
        }

        public bool UPDATE_DATA(string M_ID, string M_KEY, string GUID, string DATA)
        {
            return m_SoapService.UPDATE_DATA(M_ID, M_KEY, GUID, DATA);
        }

        public System.Data.DataSet UPDATE_VIRTUAL_CHECK_DATA(string M_ID, string M_KEY, string GUID, string ROUTING_NUMBER, string ACCOUNT_NUMBER, string C_ACCT_TYPE)
        {
            return m_SoapService.UPDATE_VIRTUAL_CHECK_DATA(M_ID, M_KEY, GUID, ROUTING_NUMBER, ACCOUNT_NUMBER, C_ACCT_TYPE);
        }

        /// <summary>
        /// Takes only the credential pair and returns the service's boolean answer.
        /// </summary>
        public bool VERIFY_SERVICE(string M_ID, string M_KEY)
        {
            return m_SoapService.VERIFY_SERVICE(M_ID, M_KEY);
        }

    }
}

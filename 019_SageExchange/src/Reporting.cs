/*
 * Exposes the merchant reporting SOAP service with one method per operation. Each method passes
 * the merchant ID, key and query arguments to the VTERM_REPORTING proxy and returns its DataSet
 * unchanged. The constructor sets the TLS versions before creating the proxy, and the only
 * argument conversion is in VIEW_SETTLED_BATCH_SUMMARY.
 */
using System.Data;

namespace Sage.Exchange
{
    public class Reporting
    {
        /// <summary>
        /// One proxy is created per Reporting object and reused by every call.
        /// </summary>
        private net.sagepayments.www.VTERM_REPORTING _soapService;

        public Reporting()
        {
            // Assigns the process-wide setting rather than adding to it, so it replaces any
            // protocols enabled before and applies to every later connection made through
            // ServicePointManager in this application domain.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;
            _soapService = new net.sagepayments.www.VTERM_REPORTING();
        }

        /// <summary>
        /// Exceptions thrown by the proxy, such as SOAP faults or network errors, reach the caller;
        /// nothing here catches them.
        /// </summary>
        public DataSet VIEW_CURRENT_BATCH_LISTING(string M_ID, string M_KEY)
        {
            return _soapService.VIEW_CURRENT_BATCH_LISTING(M_ID, M_KEY);
        }

        public DataSet VIEW_BANKCARD_TRANSACTION_DETAIL(string M_ID, string M_KEY, string REFERENCE)
        {
            return _soapService.VIEW_BANKCARD_TRANSACTION_DETAIL(M_ID, M_KEY, REFERENCE);
        }
        public DataSet VIEW_VIRTUAL_CHECK_TRANSACTION_DETAIL(string M_ID, string M_KEY, string REFERENCE)
        {
            return _soapService.VIEW_VIRTUAL_CHECK_TRANSACTION_DETAIL(M_ID, M_KEY, REFERENCE);
        }
        /// <summary>
        /// Each int flag becomes a bool by comparing it with zero: INCLUDE_BANKCARD = 1 or -1 sends
        /// true, and 0 sends false. The date strings are passed through without parsing.
        /// </summary>
        public DataSet VIEW_SETTLED_BATCH_SUMMARY(string M_ID, string M_KEY, string START_DATE, string END_DATE, int INCLUDE_BANKCARD, int INCLUDE_VIRTUAL_CHECK)
        {
            return _soapService.VIEW_SETTLED_BATCH_SUMMARY(M_ID, M_KEY, START_DATE, END_DATE, (INCLUDE_BANKCARD != 0), (INCLUDE_VIRTUAL_CHECK != 0));
        }
        public DataSet VIEW_BANKCARD_SETTLED_BATCH_LISTING(string M_ID, string M_KEY, string BATCH_REFERENCE)
        {
            return _soapService.VIEW_BANKCARD_SETTLED_BATCH_LISTING(M_ID, M_KEY, BATCH_REFERENCE);
        }
        public DataSet VIEW_VIRTUAL_CHECK_SETTLED_BATCH_LISTING(string M_ID, string M_KEY, string BATCH_REFERENCE)
        {
            return _soapService.VIEW_VIRTUAL_CHECK_SETTLED_BATCH_LISTING(M_ID, M_KEY, BATCH_REFERENCE);
        }
        public DataSet VIEW_SETTLED_BATCH_SUMMARY_90(string M_ID, string M_KEY)
        {
            return _soapService.VIEW_SETTLED_BATCH_SUMMARY_90(M_ID, M_KEY);
        }
        public DataSet VIEW_VIRTUAL_CHECK_REJECTS(string M_ID, string M_KEY, string REJECT_DATE)
        {
            return _soapService.VIEW_VIRTUAL_CHECK_REJECTS(M_ID, M_KEY, REJECT_DATE);
        }
        public DataSet VIEW_VIRTUAL_CHECK_REPAYMENTS_30(string M_ID, string M_KEY)
        {
            return _soapService.VIEW_VIRTUAL_CHECK_REPAYMENTS_30(M_ID, M_KEY);
        }
        public DataSet VIEW_VIRTUAL_CHECK_ORIGINATOR_LISTING(string M_ID, string M_KEY)
        {
            return _soapService.VIEW_VIRTUAL_CHECK_ORIGINATOR_LISTING(M_ID, M_KEY);
        }
        /// <summary>
        /// AMOUNT and the dates are forwarded as given; no formatting or validation happens here.
        /// </summary>
        public DataSet BASIC_TRANSACTION_SEARCH_100(string M_ID, string M_KEY, string CUSTOMER_NAME, string AMOUNT, string START_DATE, string END_DATE)
        {
            return _soapService.BASIC_TRANSACTION_SEARCH_100(M_ID, M_KEY, CUSTOMER_NAME, AMOUNT, START_DATE, END_DATE);
        }
        public DataSet ADVANCED_TRANSACTION_SEARCH_100(string M_ID, string M_KEY, string CUSTOMER_NAME, string AMOUNT, string START_DATE, string END_DATE, string ORDER_NUMBER, string REFERENCE)
        {
            return _soapService.ADVANCED_TRANSACTION_SEARCH_100(M_ID, M_KEY, CUSTOMER_NAME, AMOUNT, START_DATE, END_DATE, ORDER_NUMBER, REFERENCE);
        }
    }
}

namespace Sage.Exchange.net.sagepayments.www
{
    using System.Data;
    using System.Web.Services;
    using System.Web.Services.Protocols;

    /// <summary>
    /// Proxy of the virtual terminal reporting web service. Its address comes from the setting
    /// Sage_Exchange_net_sagepayments_www_VTERM_REPORTING.
    /// </summary>
    [WebServiceBinding(Name = "VTERM_REPORTINGSoap", Namespace = Ns)]
    public class VTERM_REPORTING : SoapHttpClientProtocol
    {
        private const string Ns = "https://www.sagepayments.net/web_services/vterm_extensions/reporting";

        public VTERM_REPORTING()
        {
            this.Url = global::Sage.Exchange.Properties.Settings.Default.Sage_Exchange_net_sagepayments_www_VTERM_REPORTING;
        }

        private DataSet Call(string name, params object[] args)
        {
            return (DataSet)this.Invoke(name, args)[0];
        }

        [SoapDocumentMethod(Ns + "/VIEW_CURRENT_BATCH_LISTING", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public DataSet VIEW_CURRENT_BATCH_LISTING(string M_ID, string M_KEY) => Call("VIEW_CURRENT_BATCH_LISTING", M_ID, M_KEY);

        [SoapDocumentMethod(Ns + "/VIEW_BANKCARD_TRANSACTION_DETAIL", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public DataSet VIEW_BANKCARD_TRANSACTION_DETAIL(string M_ID, string M_KEY, string REFERENCE) => Call("VIEW_BANKCARD_TRANSACTION_DETAIL", M_ID, M_KEY, REFERENCE);

        [SoapDocumentMethod(Ns + "/VIEW_VIRTUAL_CHECK_TRANSACTION_DETAIL", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public DataSet VIEW_VIRTUAL_CHECK_TRANSACTION_DETAIL(string M_ID, string M_KEY, string REFERENCE) => Call("VIEW_VIRTUAL_CHECK_TRANSACTION_DETAIL", M_ID, M_KEY, REFERENCE);

        [SoapDocumentMethod(Ns + "/VIEW_SETTLED_BATCH_SUMMARY", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public DataSet VIEW_SETTLED_BATCH_SUMMARY(string M_ID, string M_KEY, string START_DATE, string END_DATE, bool INCLUDE_BANKCARD, bool INCLUDE_VIRTUAL_CHECK) => Call("VIEW_SETTLED_BATCH_SUMMARY", M_ID, M_KEY, START_DATE, END_DATE, INCLUDE_BANKCARD, INCLUDE_VIRTUAL_CHECK);

        [SoapDocumentMethod(Ns + "/VIEW_BANKCARD_SETTLED_BATCH_LISTING", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public DataSet VIEW_BANKCARD_SETTLED_BATCH_LISTING(string M_ID, string M_KEY, string BATCH_REFERENCE) => Call("VIEW_BANKCARD_SETTLED_BATCH_LISTING", M_ID, M_KEY, BATCH_REFERENCE);

        [SoapDocumentMethod(Ns + "/VIEW_VIRTUAL_CHECK_SETTLED_BATCH_LISTING", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public DataSet VIEW_VIRTUAL_CHECK_SETTLED_BATCH_LISTING(string M_ID, string M_KEY, string BATCH_REFERENCE) => Call("VIEW_VIRTUAL_CHECK_SETTLED_BATCH_LISTING", M_ID, M_KEY, BATCH_REFERENCE);

        [SoapDocumentMethod(Ns + "/VIEW_SETTLED_BATCH_SUMMARY_90", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public DataSet VIEW_SETTLED_BATCH_SUMMARY_90(string M_ID, string M_KEY) => Call("VIEW_SETTLED_BATCH_SUMMARY_90", M_ID, M_KEY);

        [SoapDocumentMethod(Ns + "/VIEW_VIRTUAL_CHECK_REJECTS", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public DataSet VIEW_VIRTUAL_CHECK_REJECTS(string M_ID, string M_KEY, string REJECT_DATE) => Call("VIEW_VIRTUAL_CHECK_REJECTS", M_ID, M_KEY, REJECT_DATE);

        [SoapDocumentMethod(Ns + "/VIEW_VIRTUAL_CHECK_REPAYMENTS_30", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public DataSet VIEW_VIRTUAL_CHECK_REPAYMENTS_30(string M_ID, string M_KEY) => Call("VIEW_VIRTUAL_CHECK_REPAYMENTS_30", M_ID, M_KEY);

        [SoapDocumentMethod(Ns + "/VIEW_VIRTUAL_CHECK_ORIGINATOR_LISTING", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public DataSet VIEW_VIRTUAL_CHECK_ORIGINATOR_LISTING(string M_ID, string M_KEY) => Call("VIEW_VIRTUAL_CHECK_ORIGINATOR_LISTING", M_ID, M_KEY);

        [SoapDocumentMethod(Ns + "/BASIC_TRANSACTION_SEARCH_100", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public DataSet BASIC_TRANSACTION_SEARCH_100(string M_ID, string M_KEY, string CUSTOMER_NAME, string AMOUNT, string START_DATE, string END_DATE) => Call("BASIC_TRANSACTION_SEARCH_100", M_ID, M_KEY, CUSTOMER_NAME, AMOUNT, START_DATE, END_DATE);

        [SoapDocumentMethod(Ns + "/ADVANCED_TRANSACTION_SEARCH_100", RequestNamespace = Ns, ResponseNamespace = Ns)]
        public DataSet ADVANCED_TRANSACTION_SEARCH_100(string M_ID, string M_KEY, string CUSTOMER_NAME, string AMOUNT, string START_DATE, string END_DATE, string ORDER_NUMBER, string REFERENCE) => Call("ADVANCED_TRANSACTION_SEARCH_100", M_ID, M_KEY, CUSTOMER_NAME, AMOUNT, START_DATE, END_DATE, ORDER_NUMBER, REFERENCE);
    }
}

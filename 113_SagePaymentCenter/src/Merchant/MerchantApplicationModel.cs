using System;
using System.Linq;

namespace Sage.PaymentCenter.Merchant
{
    /// <summary>
    /// Every public property needs exactly one ModelField attribute, or ModelEncryptor.Encode
    /// throws. The validating setters throw ArgumentOutOfRangeException on bad input. Null and
    /// empty always pass and leave the field out of the encoding.
    /// </summary>
    public class MerchantApplicationModel
    {
        /// <summary>
        /// Matches case-insensitively and stores the canonical spelling, so "monthly" becomes
        /// "Monthly".
        /// </summary>
        private static string ValidatePeriod(string value)
        {
            if (string.IsNullOrEmpty(value)) return value;
            if (value.Equals("Monthly", StringComparison.OrdinalIgnoreCase)) return "Monthly";
            if (value.Equals("Quarterly", StringComparison.OrdinalIgnoreCase)) return "Quarterly";
            if (value.Equals("Semiannually", StringComparison.OrdinalIgnoreCase)) return "Semiannually";
            if (value.Equals("Annually", StringComparison.OrdinalIgnoreCase)) return "Annually";
            throw new ArgumentOutOfRangeException();
        }

        /// <summary>
        /// Uses double.TryParse with the current culture, so "1,5" may pass or fail depending on
        /// the locale. The original text is stored, not a normalized number.
        /// </summary>
        private static string ValidateDouble(string value)
        {
            if (string.IsNullOrEmpty(value)) return value;
            double test;
            if (double.TryParse(value, out test)) return value;
            throw new ArgumentOutOfRangeException();
        }

        /// <summary>
        /// Only whole numbers from 0 to 100 pass; "50.5" and "-1" throw.
        /// </summary>
        private static string ValidatePercentage(string value)
        {
            if (string.IsNullOrEmpty(value)) return value;
            int test;
            if (int.TryParse(value, out test))
            {
                if (test >= 0 && test <= 100) return value;
            }
            throw new ArgumentOutOfRangeException();
        }

        /// <summary>
        /// char.IsNumber accepts any Unicode numeric character, not only 0-9, so digits from other
        /// scripts and fractions such as "½" pass. Separators like "12-345" throw.
        /// </summary>
        private static string ValidateNumeric(string value)
        {
            if (string.IsNullOrEmpty(value)) return value;
            if (value.Any(c => !char.IsNumber(c))) throw new ArgumentOutOfRangeException();
            return value;
        }

        /// <summary>
        /// Accepts true/yes/1 and false/no/0 in any case and stores bool.TrueString or
        /// bool.FalseString, so "YES" becomes "True".
        /// </summary>
        private static string ValidateBoolean(string value)
        {
            if (string.IsNullOrEmpty(value)) return value;
            if (value.Equals("true", StringComparison.OrdinalIgnoreCase)) return bool.TrueString;
            if (value.Equals("yes", StringComparison.OrdinalIgnoreCase)) return bool.TrueString;
            if (value.Equals("1", StringComparison.OrdinalIgnoreCase)) return bool.TrueString;
            if (value.Equals("false", StringComparison.OrdinalIgnoreCase)) return bool.FalseString;
            if (value.Equals("no", StringComparison.OrdinalIgnoreCase)) return bool.FalseString;
            if (value.Equals("0", StringComparison.OrdinalIgnoreCase)) return bool.FalseString;
            bool test;
            // Catches what the checks above miss, such as padded " true ".
            if (bool.TryParse(value, out test)) return test ? bool.TrueString : bool.FalseString;
            throw new ArgumentOutOfRangeException();
        }

        public MerchantApplicationModel()
        {
        }

        /// <summary>
        /// Only ApplicationId is set here; CustomerId and SerialNo are also required before
        /// encoding.
        /// </summary>
        public MerchantApplicationModel(string applicationId)
        {
            ApplicationId = applicationId;
        }

        /// <summary>
        /// A unique identifier for the merchant provided by the merchant.
        /// The value must be unique for all merchants managed.
        /// </summary>
        [ModelField(Key = "b", Required = true)]
        public string CustomerId { get; set; }

        /// <summary>
        /// A unique identifier used to access the application.
        /// </summary>
        [ModelField(Key = "p", Required = true)]
        public string ApplicationId { get; set; }

        /// <summary>
        /// A unique number issued by Sage used to manage accounts.
        /// </summary>
        [ModelField(Key = "sn", Required = true)]
        public string SerialNo { get; set; }

        /// <summary>
        /// A value indicating the business type of a merchant.
        /// This must be according to IRS definition of company types.
        /// </summary>
        [ModelField(Key = "ct", Required = false)]
        public string CompanyType { get; set; }

        /// <summary>
        /// If the CompanyType is select the FederalTaxId must be tendered.
        /// Must be numeric.
        /// </summary>
        [ModelField(Key = "e", Required = false)]
        public string FederalTaxId
        {
            get { return _federalTaxId; }
            // The setter throws on bad input, so the property keeps its earlier value after a
            // failed assignment.
            set { _federalTaxId = ValidateNumeric(value); }
        }
        private string _federalTaxId;

        /// <summary>
        /// Prohibits the application from sending the activation email.
        /// Superseedes the DirectActivationOverride in ApiToken.
        /// </summary>
        [ModelField(Key = "ha", Required = false)]
        public string HideActivation
        {
            get { return _hideActivation; }
            set { _hideActivation = ValidateBoolean(value); }
        }
        private string _hideActivation;

        /// <summary>
        /// Amounts are kept as strings, so the encoded text is exactly what the caller supplied.
        /// </summary>
        [ModelField(Key = "mv", Required = false)]
        public string ProcessedAmount
        {
            get { return _processedAmount; }
            set { _processedAmount = ValidateDouble(value); }
        }
        private string _processedAmount;

        [ModelField(Key = "ht", Required = false)]
        public string HighestTicketAmount
        {
            get { return _highestTicketAmount; }
            set { _highestTicketAmount = ValidateDouble(value); }
        }
        private string _highestTicketAmount;

        [ModelField(Key = "at", Required = false)]
        public string AverageTicketAmount
        {
            get { return _averageTicketAmount; }
            set { _averageTicketAmount = ValidateDouble(value); }
        }
        private string _averageTicketAmount;

        [ModelField(Key = "ap", Required = false)]
        public string AccessPoint { get; set; }

        /// <summary>
        /// The URI for accessing the back-office.
        /// </summary>
        [ModelField(Key = "buri", Required = false)]
        public string BusinessUrl { get; set; }

        /// <summary>
        /// The value posted to the application upon completion.
        /// </summary>
        [ModelField(Key = "hstate", Required = false)]
        public string PostBackValue { get; set; }

        /// <summary>
        /// The value appended to the application upon completion.
        /// </summary>
        [ModelField(Key = "huri", Required = false)]
        public string PostBackUri { get; set; }

        /// <summary>
        /// A description of the primary item sold.
        /// All sales MUST be for the same commodity.
        /// </summary>
        [ModelField(Key = "pss", Required = false)]
        public string ProductServiceSold { get; set; }

        /// <summary>
        /// No format check is made; any text is encrypted as given.
        /// </summary>
        [ModelField(Key = "ce", Required = false)]
        public string ContactEmail { get; set; }

        /// <summary>
        /// If for some reason Sage is unable to make a direct deposit using the sales proceeds
        /// the bank routing number is used.
        /// </summary>
        [ModelField(Key = "brn", Required = false)]
        public string BankRoutingNo { get; set; }

        /// <summary>
        /// If for some reason Sage is unable to make a direct deposit using the sales proceeds
        /// the bank account number is used.
        /// </summary>
        [ModelField(Key = "ban", Required = false)]
        public string BankAccountNo { get; set; }

        /// <summary>
        /// Stored as text, so "050" passes and is sent as "050".
        /// </summary>
        [ModelField(Key = "pips", Required = false)]
        public string PercentageInPersonSales
        {
            get { return _percentageInPersonSales; }
            set { _percentageInPersonSales = ValidatePercentage(value); }
        }
        private string _percentageInPersonSales;

        /// <summary>
        /// Indicates whether customers can pay with Visa, Master Card, Discover or American Express.
        /// </summary>
        [ModelField(Key = "acc", Required = false)]
        public string AcceptsCreditCards
        {
            get { return _acceptsCreditCards; }
            set { _acceptsCreditCards = ValidateBoolean(value); }
        }
        private string _acceptsCreditCards;

        [ModelField(Key = "fp", Required = false)]
        public string AllowsFullPayment
        {
            get { return _allowsFullPayment; }
            set { _allowsFullPayment = ValidateBoolean(value); }
        }
        private string _allowsFullPayment;

        /// <summary>
        /// The value must be digits only; "30 days" throws.
        /// </summary>
        [ModelField(Key = "fndpd", Required = false)]
        public string NumberDaysForDeliveryFull
        {
            get { return _numberDaysForDeliveryFull; }
            set { _numberDaysForDeliveryFull = ValidateNumeric(value); }
        }
        private string _numberDaysForDeliveryFull;

        [ModelField(Key = "pp", Required = false)]
        public string AllowsPartialPayment
        {
            get { return _allowsPartialPayment; }
            set { _allowsPartialPayment = ValidateBoolean(value); }
        }
        private string _allowsPartialPayment;

        [ModelField(Key = "pndpd", Required = false)]
        public string NumberDaysForDeliveryPartial
        {
            get { return _numberDaysForDeliveryPartial; }
            set { _numberDaysForDeliveryPartial = ValidateNumeric(value); }
        }
        private string _numberDaysForDeliveryPartial;

        [ModelField(Key = "praps", Required = false)]
        public string AllowsPaymentAfterDelivery
        {
            get { return _allowsPaymentAfterDelivery; }
            set { _allowsPaymentAfterDelivery = ValidateBoolean(value); }
        }
        private string _allowsPaymentAfterDelivery;

        [ModelField(Key = "rb", Required = false)]
        public string AllowsRecurringBilling
        {
            get { return _allowsRecurringBilling; }
            set { _allowsRecurringBilling = ValidateBoolean(value); }
        }
        private string _allowsRecurringBilling;

        /// <summary>
        /// Monthly, Quarterly, Semiannually, Annually
        /// </summary>
        [ModelField(Key = "rbps", Required = false)]
        public string RecurringBillingProductService
        {
            get { return _recurringBillingProductService; }
            set { _recurringBillingProductService = ValidatePeriod(value); }
        }
        private string _recurringBillingProductService;

        [ModelField(Key = "fpso", Required = false)]
        public string FulfillmentOutsourced
        {
            get { return _fulfillmentOutsourced; }
            set { _fulfillmentOutsourced = ValidateBoolean(value); }
        }
        private string _fulfillmentOutsourced;

        /// <summary>
        /// The legal name as defined by the filing with the state or Federal Government.
        /// </summary>
        [ModelField(Key = "bn", Required = false)]
        public string BusinessName { get; set; }

        /// <summary>
        /// A common name by which your business is commonly known.
        /// </summary>
        [ModelField(Key = "bdba", Required = false)]
        public string DoingBusinessAsName { get; set; }

        [ModelField(Key = "ba", Required = false)]
        public string BusinessAddress { get; set; }

        [ModelField(Key = "bc", Required = false)]
        public string BusinessCity { get; set; }

        [ModelField(Key = "bst", Required = false)]
        public string BusinessState { get; set; }

        [ModelField(Key = "bzip", Required = false)]
        public string BusinessZip { get; set; }

        [ModelField(Key = "bp", Required = false)]
        public string BusinessPhone { get; set; }

        /// <summary>
        /// The telephone number for the alternate facsimile machine.
        /// </summary>
        [ModelField(Key = "bf", Required = false)]
        public string BusinessFax { get; set; }

        [ModelField(Key = "bcn", Required = false)]
        public string BusinessContactName { get; set; }

        [ModelField(Key = "la", Required = false)]
        public string LocationAddress { get; set; }

        [ModelField(Key = "lc", Required = false)]
        public string LocationCity { get; set; }

        [ModelField(Key = "lst", Required = false)]
        public string LocationState { get; set; }

        [ModelField(Key = "lzip", Required = false)]
        public string LocationZip { get; set; }

        /// <summary>
        /// The physical address of the person applying for merchant processing.
        /// This may or may not be part of the business address.
        /// </summary>
        [ModelField(Key = "aa", Required = false)]
        public string ApplicationAddress { get; set; }

        [ModelField(Key = "ac", Required = false)]
        public string ApplicationCity { get; set; }

        [ModelField(Key = "ast", Required = false)]
        public string ApplicationState { get; set; }

        [ModelField(Key = "azip", Required = false)]
        public string ApplicationZip { get; set; }

        /// <summary>
        /// The first name of the person applying for merchant processing.
        /// </summary>
        [ModelField(Key = "afn", Required = false)]
        public string ApplicationFirstName { get; set; }

        /// <summary>
        /// The last name of the person applying for merchant processing.
        /// </summary>
        [ModelField(Key = "aln", Required = false)]
        public string ApplicationLastName { get; set; }

        /// <summary>
        /// The role of the applier within the organization.
        /// Owner,President, etc...
        /// </summary>
        [ModelField(Key = "att", Required = false)]
        public string ApplicationTitle { get; set; }
    }
}

/*
 * Models one transaction record for Newtonsoft.Json so that only fields that have been assigned
 * are written out. Every property setter records its own C# property name as true in a private
 * string-to-bool map. A matching ShouldSerializeX method reads that map back; Json.NET finds it by
 * naming convention and calls it before writing property X. Reset empties the map, so later
 * serializations skip every property while the stored values stay in their fields. The string
 * indexer lets callers switch a flag on or off by property name without touching the value.
 */
using Newtonsoft.Json;
using System;
using System.Collections.Generic;

namespace Sage.Fenrerix.Models
{
    /// <summary>
    /// Inherits from BaseEntityReset and overrides its Reset. The flag map and every per-field flag
    /// live in this class. A new field therefore needs three matching pieces: a backing field, a
    /// setter that writes the flag under the exact property name, and a ShouldSerialize method
    /// whose name and key use that same property name.
    /// </summary>
    public class TransactionEntity : BaseEntityReset
    {
        /// <summary>
        /// Drops every flag at once rather than setting each to false. Backing fields keep their
        /// values, so getters still return them. Until a setter or the indexer flags a name again,
        /// each ShouldSerialize method returns false. Example: after setting Id and
        /// TransactionAmount and then calling Reset, serializing writes neither "id" nor
        /// "transaction_amount".
        /// </summary>
        public override void Reset()
        {
            _shouldSerialize.Clear();
        }

        /// <summary>
        /// Json.NET pairs this method with the Id property by its ShouldSerialize prefix and checks
        /// it before writing "id". It returns true only when the key exists and its flag is true.
        /// Example: on a new instance with only Id = "t1" set, this returns true and
        /// ShouldSerializePaymentMethod returns false, so "id" is written and "payment_method" is
        /// not.
        /// </summary>
        public bool ShouldSerializeId()
        {
            // ContainsKey is tested first because the map has no entry for a property that was
            // never set or flagged. Indexing a missing key would throw, and the && keeps that
            // lookup from running.
            return (_shouldSerialize.ContainsKey("Id") && _shouldSerialize["Id"]);
        }

        /// <summary>
        /// The same two-step check repeats for each property below. The string key must equal the
        /// C# property name, not the JSON name: here the key is "PaymentMethod" even though the
        /// JSON carries "payment_method".
        /// </summary>
        public bool ShouldSerializePaymentMethod()
        {
            return (_shouldSerialize.ContainsKey("PaymentMethod") && _shouldSerialize["PaymentMethod"]);
        }

        public bool ShouldSerializeAccountVaultId()
        {
            return (_shouldSerialize.ContainsKey("AccountVaultId") && _shouldSerialize["AccountVaultId"]);
        }

        public bool ShouldSerializeRecurringId()
        {
            return (_shouldSerialize.ContainsKey("RecurringId") && _shouldSerialize["RecurringId"]);
        }

        public bool ShouldSerializeFirstSix()
        {
            return (_shouldSerialize.ContainsKey("FirstSix") && _shouldSerialize["FirstSix"]);
        }

        public bool ShouldSerializeLastFour()
        {
            return (_shouldSerialize.ContainsKey("LastFour") && _shouldSerialize["LastFour"]);
        }

        public bool ShouldSerializeAccountHolderName()
        {
            return (_shouldSerialize.ContainsKey("AccountHolderName") && _shouldSerialize["AccountHolderName"]);
        }

        /// <summary>
        /// Example for a value-type property: a fresh instance has _transactionAmount 0 and no
        /// "TransactionAmount" key, so this returns false and no amount is written. Once
        /// TransactionAmount = 10.5 is assigned, this returns true and "transaction_amount": 10.5
        /// is written.
        /// </summary>
        public bool ShouldSerializeTransactionAmount()
        {
            return (_shouldSerialize.ContainsKey("TransactionAmount") && _shouldSerialize["TransactionAmount"]);
        }

        public bool ShouldSerializeDescription()
        {
            return (_shouldSerialize.ContainsKey("Description") && _shouldSerialize["Description"]);
        }

        public bool ShouldSerializeTransactionCode()
        {
            return (_shouldSerialize.ContainsKey("TransactionCode") && _shouldSerialize["TransactionCode"]);
        }

        /// <summary>
        /// The key "AVSResult" guards the JSON name "avs". If this string and the one written in
        /// the AVSResult setter ever differ, the check finds no true entry and the field is never
        /// written.
        /// </summary>
        public bool ShouldSerializeAVSResult()
        {
            return (_shouldSerialize.ContainsKey("AVSResult") && _shouldSerialize["AVSResult"]);
        }

        public bool ShouldSerializeBatch()
        {
            return (_shouldSerialize.ContainsKey("Batch") && _shouldSerialize["Batch"]);
        }

        public bool ShouldSerializeOrderNumber()
        {
            return (_shouldSerialize.ContainsKey("OrderNumber") && _shouldSerialize["OrderNumber"]);
        }

        public bool ShouldSerializeVerbiage()
        {
            return (_shouldSerialize.ContainsKey("Verbiage") && _shouldSerialize["Verbiage"]);
        }

        public bool ShouldSerializeTransactionSettlementStatus()
        {
            return (_shouldSerialize.ContainsKey("TransactionSettlementStatus") && _shouldSerialize["TransactionSettlementStatus"]);
        }

        public bool ShouldSerializeEffectiveDate()
        {
            return (_shouldSerialize.ContainsKey("EffectiveDate") && _shouldSerialize["EffectiveDate"]);
        }

        public bool ShouldSerializeRoutingNumber()
        {
            return (_shouldSerialize.ContainsKey("RoutingNumber") && _shouldSerialize["RoutingNumber"]);
        }

        public bool ShouldSerializeReturnDate()
        {
            return (_shouldSerialize.ContainsKey("ReturnDate") && _shouldSerialize["ReturnDate"]);
        }

        /// <summary>
        /// For int properties such as this one, the flag is what separates an unset field from a
        /// real zero. An unassigned CreatedTs is left out, while one explicitly set to 0 is written
        /// as 0.
        /// </summary>
        public bool ShouldSerializeCreatedTs()
        {
            return (_shouldSerialize.ContainsKey("CreatedTs") && _shouldSerialize["CreatedTs"]);
        }

        public bool ShouldSerializeModifiedTs()
        {
            return (_shouldSerialize.ContainsKey("ModifiedTs") && _shouldSerialize["ModifiedTs"]);
        }

        public bool ShouldSerializeTransactionApiId()
        {
            return (_shouldSerialize.ContainsKey("TransactionApiId") && _shouldSerialize["TransactionApiId"]);
        }

        public bool ShouldSerializeTermsAgreement()
        {
            return (_shouldSerialize.ContainsKey("TermsAgreement") && _shouldSerialize["TermsAgreement"]);
        }

        public bool ShouldSerializeNotificationEmailAddress()
        {
            return (_shouldSerialize.ContainsKey("NotificationEmailAddress") && _shouldSerialize["NotificationEmailAddress"]);
        }

        /// <summary>
        /// Assigning false to a bool property still sets the flag. A bool explicitly set to false
        /// is written as false, while one never assigned is omitted entirely.
        /// </summary>
        public bool ShouldSerializeNotificationEmailSent()
        {
            return (_shouldSerialize.ContainsKey("NotificationEmailSent") && _shouldSerialize["NotificationEmailSent"]);
        }

        public bool ShouldSerializeResponseMessage()
        {
            return (_shouldSerialize.ContainsKey("ResponseMessage") && _shouldSerialize["ResponseMessage"]);
        }

        public bool ShouldSerializeAuthorizationAmount()
        {
            return (_shouldSerialize.ContainsKey("AuthorizationAmount") && _shouldSerialize["AuthorizationAmount"]);
        }

        public bool ShouldSerializeAuthorizationCode()
        {
            return (_shouldSerialize.ContainsKey("AuthorizationCode") && _shouldSerialize["AuthorizationCode"]);
        }

        public bool ShouldSerializeStatusId()
        {
            return (_shouldSerialize.ContainsKey("StatusId") && _shouldSerialize["StatusId"]);
        }

        public bool ShouldSerializeTypeId()
        {
            return (_shouldSerialize.ContainsKey("TypeId") && _shouldSerialize["TypeId"]);
        }

        public bool ShouldSerializeLocationId()
        {
            return (_shouldSerialize.ContainsKey("LocationId") && _shouldSerialize["LocationId"]);
        }

        public bool ShouldSerializeResponseReasonCode()
        {
            return (_shouldSerialize.ContainsKey("ResponseReasonCode") && _shouldSerialize["ResponseReasonCode"]);
        }

        public bool ShouldSerializeContactId()
        {
            return (_shouldSerialize.ContainsKey("ContactId") && _shouldSerialize["ContactId"]);
        }

        public bool ShouldSerializeBillingZipcode()
        {
            return (_shouldSerialize.ContainsKey("BillingZipcode") && _shouldSerialize["BillingZipcode"]);
        }

        public bool ShouldSerializeBillingStreetAddress()
        {
            return (_shouldSerialize.ContainsKey("BillingStreetAddress") && _shouldSerialize["BillingStreetAddress"]);
        }

        public bool ShouldSerializeProductTransactionId()
        {
            return (_shouldSerialize.ContainsKey("ProductTransactionId") && _shouldSerialize["ProductTransactionId"]);
        }

        /// <summary>
        /// The key here is "TaxAmount", although the property's JSON name is the shorter "tax".
        /// </summary>
        public bool ShouldSerializeTaxAmount()
        {
            return (_shouldSerialize.ContainsKey("TaxAmount") && _shouldSerialize["TaxAmount"]);
        }

        public bool ShouldSerializeCustomerIp()
        {
            return (_shouldSerialize.ContainsKey("CustomerIp") && _shouldSerialize["CustomerIp"]);
        }

        public bool ShouldSerializeCustomerId()
        {
            return (_shouldSerialize.ContainsKey("CustomerId") && _shouldSerialize["CustomerId"]);
        }

        public bool ShouldSerializePONumber()
        {
            return (_shouldSerialize.ContainsKey("PONumber") && _shouldSerialize["PONumber"]);
        }

        public bool ShouldSerializeAVSEnhanced()
        {
            return (_shouldSerialize.ContainsKey("AVSEnhanced") && _shouldSerialize["AVSEnhanced"]);
        }

        public bool ShouldSerializeCVVResponse()
        {
            return (_shouldSerialize.ContainsKey("CVVResponse") && _shouldSerialize["CVVResponse"]);
        }

        public bool ShouldSerializeBillingPhoneNumber()
        {
            return (_shouldSerialize.ContainsKey("BillingPhoneNumber") && _shouldSerialize["BillingPhoneNumber"]);
        }

        public bool ShouldSerializeBillingCity()
        {
            return (_shouldSerialize.ContainsKey("BillingCity") && _shouldSerialize["BillingCity"]);
        }

        public bool ShouldSerializeBillingState()
        {
            return (_shouldSerialize.ContainsKey("BillingState") && _shouldSerialize["BillingState"]);
        }

        public bool ShouldSerializeClerkNumber()
        {
            return (_shouldSerialize.ContainsKey("ClerkNumber") && _shouldSerialize["ClerkNumber"]);
        }

        public bool ShouldSerializeTipAmount()
        {
            return (_shouldSerialize.ContainsKey("TipAmount") && _shouldSerialize["TipAmount"]);
        }

        public bool ShouldSerializeCreatedUserId()
        {
            return (_shouldSerialize.ContainsKey("CreatedUserId") && _shouldSerialize["CreatedUserId"]);
        }

        public bool ShouldSerializeModifiedUserId()
        {
            return (_shouldSerialize.ContainsKey("ModifiedUserId") && _shouldSerialize["ModifiedUserId"]);
        }

        public bool ShouldSerializeACHIdentifier()
        {
            return (_shouldSerialize.ContainsKey("ACHIdentifier") && _shouldSerialize["ACHIdentifier"]);
        }

        public bool ShouldSerializeCheckNumber()
        {
            return (_shouldSerialize.ContainsKey("CheckNumber") && _shouldSerialize["CheckNumber"]);
        }

        public bool ShouldSerializeSettleDate()
        {
            return (_shouldSerialize.ContainsKey("SettleDate") && _shouldSerialize["SettleDate"]);
        }

        public bool ShouldSerializeChargeBackDate()
        {
            return (_shouldSerialize.ContainsKey("ChargeBackDate") && _shouldSerialize["ChargeBackDate"]);
        }

        public bool ShouldSerializeVoidDate()
        {
            return (_shouldSerialize.ContainsKey("VoidDate") && _shouldSerialize["VoidDate"]);
        }

        public bool ShouldSerializeAccountType()
        {
            return (_shouldSerialize.ContainsKey("AccountType") && _shouldSerialize["AccountType"]);
        }

        public bool ShouldSerializeIsRecurring()
        {
            return (_shouldSerialize.ContainsKey("IsRecurring") && _shouldSerialize["IsRecurring"]);
        }

        public bool ShouldSerializeIsAccountVault()
        {
            return (_shouldSerialize.ContainsKey("IsAccountVault") && _shouldSerialize["IsAccountVault"]);
        }

        public bool ShouldSerializeCustomField1()
        {
            return (_shouldSerialize.ContainsKey("CustomField1") && _shouldSerialize["CustomField1"]);
        }

        public bool ShouldSerializeCustomField2()
        {
            return (_shouldSerialize.ContainsKey("CustomField2") && _shouldSerialize["CustomField2"]);
        }

        public bool ShouldSerializeCustomField3()
        {
            return (_shouldSerialize.ContainsKey("CustomField3") && _shouldSerialize["CustomField3"]);
        }

        public bool ShouldSerializeTerminalSerialNumber()
        {
            return (_shouldSerialize.ContainsKey("TerminalSerialNumber") && _shouldSerialize["TerminalSerialNumber"]);
        }

        public bool ShouldSerializeEntryMode()
        {
            return (_shouldSerialize.ContainsKey("EntryMode") && _shouldSerialize["EntryMode"]);
        }

        public bool ShouldSerializeTerminalId()
        {
            return (_shouldSerialize.ContainsKey("TerminalId") && _shouldSerialize["TerminalId"]);
        }

        public bool ShouldSerializeQuickInvoiceId()
        {
            return (_shouldSerialize.ContainsKey("QuickInvoiceId") && _shouldSerialize["QuickInvoiceId"]);
        }

        public bool ShouldSerializeACHSecCode()
        {
            return (_shouldSerialize.ContainsKey("ACHSecCode") && _shouldSerialize["ACHSecCode"]);
        }

        public bool ShouldSerializeHostedPaymentPageId()
        {
            return (_shouldSerialize.ContainsKey("HostedPaymentPageId") && _shouldSerialize["HostedPaymentPageId"]);
        }

        public bool ShouldSerializeTrxSourceId()
        {
            return (_shouldSerialize.ContainsKey("TrxSourceId") && _shouldSerialize["TrxSourceId"]);
        }

        public bool ShouldSerializeTransactionBatchId()
        {
            return (_shouldSerialize.ContainsKey("TransactionBatchId") && _shouldSerialize["TransactionBatchId"]);
        }

        public bool ShouldSerializeEmvReceiptData()
        {
            return (_shouldSerialize.ContainsKey("EmvReceiptData") && _shouldSerialize["EmvReceiptData"]);
        }

        /// <summary>
        /// Covers the Links property, which is written under "_links". The key "Links" is the one
        /// its setter writes.
        /// </summary>
        public bool ShouldSerializeLinks()
        {
            return (_shouldSerialize.ContainsKey("Links") && _shouldSerialize["Links"]);
        }

        #region Generic Properties

        /// <summary>
        /// Keyed by C# property name. An entry appears the first time a setter or the indexer
        /// writes it, and a value of false means the entry exists but is switched off; in either
        /// case the matching ShouldSerialize method returns false. Json.NET deserializes through
        /// the public setters, so each field read from JSON is flagged here, and re-serializing
        /// that instance writes those same fields back.
        /// </summary>
        Dictionary<string, bool> _shouldSerialize = new Dictionary<string, bool>();

        LinksEntity _links;
        /// <summary>
        /// Serialized under "_links". Its setter flags it even when the value is null, so assigning
        /// null still makes ShouldSerializeLinks return true.
        /// </summary>
        [JsonProperty("_links")]
        public LinksEntity Links
        {
            get { return _links; }
            set
            {
                _shouldSerialize["Links"] = true; _links = value;
            }
        }

        /// <summary>
        /// Marked JsonIgnore so the indexer is not treated as data. It reads or writes a flag by
        /// property name. For example, this["TaxAmount"] = false keeps TaxAmount's value but stops
        /// "tax" from being written. Likewise, this["TipAmount"] = true makes "tip_amount" be
        /// written even if TipAmount was never assigned, in which case it is 0.
        /// </summary>
        [JsonIgnore]
        public bool this[string propertyName]
        {
            get
            {
                // Reads the dictionary directly, without the ContainsKey test the ShouldSerialize
                // methods use. Reading a name that no setter or indexer write has added throws
                // KeyNotFoundException.
                return _shouldSerialize[propertyName];
            }
            set
            {
                // Adds or overwrites the entry and accepts any string. A JSON-style name such as
                // "tax" creates a flag that no ShouldSerialize method reads, so it has no effect
                // on output.
                _shouldSerialize[propertyName] = value;
            }
        }
        #endregion

        #region Attribute Properties

        string _id;
        /// <summary>
        /// Each attribute property below follows this pattern: JsonProperty gives the wire name,
        /// the getter returns the backing field as is, and the setter flags the property name and
        /// then stores the value.
        /// </summary>
        [JsonProperty("id")]
        public string Id
        {
            get { return _id; }
            // Both steps run on every assignment, including an assignment of null or of the value
            // already held. Any write, even a no-op, therefore makes the field serialize.
            set { _shouldSerialize["Id"] = true; _id = value; }
        }

        string _paymentMethod;
        [JsonProperty("payment_method")]
        public string PaymentMethod
        {
            get { return _paymentMethod; }
            set { _shouldSerialize["PaymentMethod"] = true; _paymentMethod = value; }
        }

        string _accountVaultId;
        [JsonProperty("account_vault_id")]
        public string AccountVaultId
        {
            get { return _accountVaultId; }
            set { _shouldSerialize["AccountVaultId"] = true; _accountVaultId = value; }
        }

        string _recurringId;
        [JsonProperty("recurring_id")]
        public string RecurringId
        {
            get { return _recurringId; }
            set { _shouldSerialize["RecurringId"] = true; _recurringId = value; }
        }

        string _firstSix;
        [JsonProperty("first_six")]
        public string FirstSix
        {
            get { return _firstSix; }
            set { _shouldSerialize["FirstSix"] = true; _firstSix = value; }
        }

        string _lastFour;
        [JsonProperty("last_four")]
        public string LastFour
        {
            get { return _lastFour; }
            set { _shouldSerialize["LastFour"] = true; _lastFour = value; }
        }

        // Account Holder's Name
        string _accountHolderName;
        [JsonProperty("account_holder_name")]
        public string AccountHolderName
        {
            get { return _accountHolderName; }
            set { _shouldSerialize["AccountHolderName"] = true; _accountHolderName = value; }
        }

        /// <summary>
        /// Amounts are held as double and written as JSON numbers. For example, TransactionAmount =
        /// 10.5 appears as "transaction_amount": 10.5.
        /// </summary>
        double _transactionAmount;
        [JsonProperty("transaction_amount")]
        public double TransactionAmount
        {
            get { return _transactionAmount; }
            set { _shouldSerialize["TransactionAmount"] = true; _transactionAmount = value; }
        }

        string _description;
        [JsonProperty("description")]
        public string Description
        {
            get { return _description; }
            set { _shouldSerialize["Description"] = true; _description = value; }
        }

        string _transactionCode;
        [JsonProperty("transaction_code")]
        public string TransactionCode
        {
            get { return _transactionCode; }
            set { _shouldSerialize["TransactionCode"] = true; _transactionCode = value; }
        }

        string _avsResult;
        /// <summary>
        /// The wire name "avs" differs from the property name, but the flag key stays "AVSResult",
        /// matching ShouldSerializeAVSResult.
        /// </summary>
        [JsonProperty("avs")]
        public string AVSResult
        {
            get { return _avsResult; }
            set { _shouldSerialize["AVSResult"] = true; _avsResult = value; }
        }

        string _batch;
        [JsonProperty("batch")]
        public string Batch
        {
            get { return _batch; }
            set { _shouldSerialize["Batch"] = true; _batch = value; }
        }

        string _orderNumber;
        /// <summary>
        /// Wire name "order_num". Deserialization maps that JSON key onto OrderNumber through this
        /// attribute, and the flag is set under "OrderNumber".
        /// </summary>
        [JsonProperty("order_num")]
        public string OrderNumber
        {
            get { return _orderNumber; }
            set { _shouldSerialize["OrderNumber"] = true; _orderNumber = value; }
        }

        string _verbiage;
        [JsonProperty("verbiage")]
        public string Verbiage
        {
            get { return _verbiage; }
            set { _shouldSerialize["Verbiage"] = true; _verbiage = value; }
        }

        string _transactionSettlementStatus;
        [JsonProperty("transaction_settlement_status")]
        public string TransactionSettlementStatus
        {
            get { return _transactionSettlementStatus; }
            set { _shouldSerialize["TransactionSettlementStatus"] = true; _transactionSettlementStatus = value; }
        }

        string _effectiveDate;
        [JsonProperty("effective_date")]
        public string EffectiveDate
        {
            get { return _effectiveDate; }
            set { _shouldSerialize["EffectiveDate"] = true; _effectiveDate = value; }
        }

        string _routingNumber;
        /// <summary>
        /// Written and read under "routing", not "routing_number". The flag key remains
        /// "RoutingNumber".
        /// </summary>
        [JsonProperty("routing")]
        public string RoutingNumber
        {
            get { return _routingNumber; }
            set { _shouldSerialize["RoutingNumber"] = true; _routingNumber = value; }
        }

        string _returnDate;
        [JsonProperty("return_date")]
        public string ReturnDate
        {
            get { return _returnDate; }
            set { _shouldSerialize["ReturnDate"] = true; _returnDate = value; }
        }

        /// <summary>
        /// Held as an int, so Json.NET reads and writes "created_ts" as a whole number. A value
        /// that does not fit an int cannot be stored here.
        /// </summary>
        int _createdTs;
        [JsonProperty("created_ts")]
        public int CreatedTs
        {
            get { return _createdTs; }
            set { _shouldSerialize["CreatedTs"] = true; _createdTs = value; }
        }

        int _modifiedTs;
        [JsonProperty("modified_ts")]
        public int ModifiedTs
        {
            get { return _modifiedTs; }
            set { _shouldSerialize["ModifiedTs"] = true; _modifiedTs = value; }
        }

        string _transactionApiId;
        [JsonProperty("transaction_api_id")]
        public string TransactionApiId
        {
            get { return _transactionApiId; }
            set { _shouldSerialize["TransactionApiId"] = true; _transactionApiId = value; }
        }

        int _termsAgreement;
        /// <summary>
        /// Held as an int rather than a bool, so "terms_agree" carries a number in the JSON.
        /// </summary>
        [JsonProperty("terms_agree")]
        public int TermsAgreement
        {
            get { return _termsAgreement; }
            set { _shouldSerialize["TermsAgreement"] = true; _termsAgreement = value; }
        }

        string _notificationEmailAddress;
        [JsonProperty("notification_email_address")]
        public string NotificationEmailAddress
        {
            get { return _notificationEmailAddress; }
            set { _shouldSerialize["NotificationEmailAddress"] = true; _notificationEmailAddress = value; }
        }

        bool _notificationEmailSent;
        /// <summary>
        /// As with other bools, setting false still flags this property, so
        /// "notification_email_sent": false is written once it has been assigned.
        /// </summary>
        [JsonProperty("notification_email_sent")]
        public bool NotificationEmailSent
        {
            get { return _notificationEmailSent; }
            set { _shouldSerialize["NotificationEmailSent"] = true; _notificationEmailSent = value; }
        }

        string _responseMessage;
        [JsonProperty("response_message")]
        public string ResponseMessage
        {
            get { return _responseMessage; }
            set { _shouldSerialize["ResponseMessage"] = true; _responseMessage = value; }
        }

        double _authorizationAmount;
        /// <summary>
        /// Another double amount, written under "auth_amount". Its flag is separate from
        /// TransactionAmount's, so setting one does not cause the other to be written.
        /// </summary>
        [JsonProperty("auth_amount")]
        public double AuthorizationAmount
        {
            get { return _authorizationAmount; }
            set { _shouldSerialize["AuthorizationAmount"] = true; _authorizationAmount = value; }
        }

        string _authorizationCode;
        [JsonProperty("auth_code")]
        public string AuthorizationCode
        {
            get { return _authorizationCode; }
            set { _shouldSerialize["AuthorizationCode"] = true; _authorizationCode = value; }
        }

        int _statusId;
        [JsonProperty("status_id")]
        public int StatusId
        {
            get { return _statusId; }
            set { _shouldSerialize["StatusId"] = true; _statusId = value; }
        }

        int _typeId;
        [JsonProperty("type_id")]
        public int TypeId
        {
            get { return _typeId; }
            set { _shouldSerialize["TypeId"] = true; _typeId = value; }
        }

        string _locationId;
        [JsonProperty("location_id")]
        public string LocationId
        {
            get { return _locationId; }
            set { _shouldSerialize["LocationId"] = true; _locationId = value; }
        }

        int _responseReasonCode;
        /// <summary>
        /// The JSON name is "reason_code_id" while the flag key is "ResponseReasonCode". The
        /// indexer must be given the latter to affect this field.
        /// </summary>
        [JsonProperty("reason_code_id")]
        public int ResponseReasonCode
        {
            get { return _responseReasonCode; }
            set { _shouldSerialize["ResponseReasonCode"] = true; _responseReasonCode = value; }
        }

        string _contactId;
        [JsonProperty("contact_id")]
        public string ContactId
        {
            get { return _contactId; }
            set { _shouldSerialize["ContactId"] = true; _contactId = value; }
        }

        string _billingZipcode;
        [JsonProperty("billing_zip")]
        public string BillingZipcode
        {
            get { return _billingZipcode; }
            set { _shouldSerialize["BillingZipcode"] = true; _billingZipcode = value; }
        }

        string _billingStreetAddress;
        [JsonProperty("billing_street")]
        public string BillingStreetAddress
        {
            get { return _billingStreetAddress; }
            set { _shouldSerialize["BillingStreetAddress"] = true; _billingStreetAddress = value; }
        }

        string _productTransactionId;
        [JsonProperty("product_transaction_id")]
        public string ProductTransactionId
        {
            get { return _productTransactionId; }
            set { _shouldSerialize["ProductTransactionId"] = true; _productTransactionId = value; }
        }

        double _taxAmount;
        /// <summary>
        /// Stored under the wire name "tax". Its flag and ShouldSerialize key are "TaxAmount".
        /// </summary>
        [JsonProperty("tax")]
        public double TaxAmount
        {
            get { return _taxAmount; }
            set { _shouldSerialize["TaxAmount"] = true; _taxAmount = value; }
        }

        string _customerIp;
        [JsonProperty("customer_ip")]
        public string CustomerIp
        {
            get { return _customerIp; }
            set { _shouldSerialize["CustomerIp"] = true; _customerIp = value; }
        }

        string _customerId;
        [JsonProperty("customer_id")]
        public string CustomerId
        {
            get { return _customerId; }
            set { _shouldSerialize["CustomerId"] = true; _customerId = value; }
        }

        string _poNumber;
        [JsonProperty("po_number")]
        public string PONumber
        {
            get { return _poNumber; }
            set { _shouldSerialize["PONumber"] = true; _poNumber = value; }
        }

        string _avsEnhanced;
        [JsonProperty("avs_enhanced")]
        public string AVSEnhanced
        {
            get { return _avsEnhanced; }
            set { _shouldSerialize["AVSEnhanced"] = true; _avsEnhanced = value; }
        }

        string _cvvResponse;
        [JsonProperty("cvv_response")]
        public string CVVResponse
        {
            get { return _cvvResponse; }
            set { _shouldSerialize["CVVResponse"] = true; _cvvResponse = value; }
        }

        string _billingPhoneNumber;
        [JsonProperty("billing_phone")]
        public string BillingPhoneNumber
        {
            get { return _billingPhoneNumber; }
            set { _shouldSerialize["BillingPhoneNumber"] = true; _billingPhoneNumber = value; }
        }

        string _billingCity;
        [JsonProperty("billing_city")]
        public string BillingCity
        {
            get { return _billingCity; }
            set { _shouldSerialize["BillingCity"] = true; _billingCity = value; }
        }

        string _billingState;
        [JsonProperty("billing_state")]
        public string BillingState
        {
            get { return _billingState; }
            set { _shouldSerialize["BillingState"] = true; _billingState = value; }
        }

        string _clerkNumber;
        [JsonProperty("clerk_number")]
        public string ClerkNumber
        {
            get { return _clerkNumber; }
            set { _shouldSerialize["ClerkNumber"] = true; _clerkNumber = value; }
        }

        double _tipAmount;
        /// <summary>
        /// Written under "tip_amount" once assigned. An unassigned tip is omitted rather than sent
        /// as 0.
        /// </summary>
        [JsonProperty("tip_amount")]
        public double TipAmount
        {
            get { return _tipAmount; }
            set { _shouldSerialize["TipAmount"] = true; _tipAmount = value; }
        }

        string _createdUserId;
        [JsonProperty("created_user_id")]
        public string CreatedUserId
        {
            get { return _createdUserId; }
            set { _shouldSerialize["CreatedUserId"] = true; _createdUserId = value; }
        }

        string _modifiedUserId;
        [JsonProperty("modified_user_id")]
        public string ModifiedUserId
        {
            get { return _modifiedUserId; }
            set { _shouldSerialize["ModifiedUserId"] = true; _modifiedUserId = value; }
        }

        string _achIdentifier;
        [JsonProperty("ach_identifier")]
        public string ACHIdentifier
        {
            get { return _achIdentifier; }
            set { _shouldSerialize["ACHIdentifier"] = true; _achIdentifier = value; }
        }

        string _checkNumber;
        [JsonProperty("check_number")]
        public string CheckNumber
        {
            get { return _checkNumber; }
            set { _shouldSerialize["CheckNumber"] = true; _checkNumber = value; }
        }

        string _settleDate;
        [JsonProperty("settle_date")]
        public string SettleDate
        {
            get { return _settleDate; }
            set { _shouldSerialize["SettleDate"] = true; _settleDate = value; }
        }

        string _chargeBackDate;
        [JsonProperty("charge_back_date")]
        public string ChargeBackDate
        {
            get { return _chargeBackDate; }
            set { _shouldSerialize["ChargeBackDate"] = true; _chargeBackDate = value; }
        }

        string _voidDate;
        [JsonProperty("void_date")]
        public string VoidDate
        {
            get { return _voidDate; }
            set { _shouldSerialize["VoidDate"] = true; _voidDate = value; }
        }

        string _accountType;
        [JsonProperty("account_type")]
        public string AccountType
        {
            get { return _accountType; }
            set { _shouldSerialize["AccountType"] = true; _accountType = value; }
        }

        bool _isRecurring;
        [JsonProperty("is_recurring")]
        public bool IsRecurring
        {
            get { return _isRecurring; }
            set { _shouldSerialize["IsRecurring"] = true; _isRecurring = value; }
        }

        bool _isAccountVault;
        /// <summary>
        /// Written and read as "is_accountvault", with no underscore before "vault", unlike
        /// "account_vault_id" above. The flag key is "IsAccountVault".
        /// </summary>
        [JsonProperty("is_accountvault")]
        public bool IsAccountVault
        {
            get { return _isAccountVault; }
            set { _shouldSerialize["IsAccountVault"] = true; _isAccountVault = value; }
        }

        string _customField1;
        /// <summary>
        /// Stored under "transaction_c1". CustomField2 and CustomField3 follow the same scheme as
        /// "transaction_c2" and "transaction_c3".
        /// </summary>
        [JsonProperty("transaction_c1")]
        public string CustomField1
        {
            get { return _customField1; }
            set { _shouldSerialize["CustomField1"] = true; _customField1 = value; }
        }

        string _customField2;
        [JsonProperty("transaction_c2")]
        public string CustomField2
        {
            get { return _customField2; }
            set { _shouldSerialize["CustomField2"] = true; _customField2 = value; }
        }

        string _customField3;
        [JsonProperty("transaction_c3")]
        public string CustomField3
        {
            get { return _customField3; }
            set { _shouldSerialize["CustomField3"] = true; _customField3 = value; }
        }

        string _terminalSerialNumber;
        [JsonProperty("terminal_serial_number")]
        public string TerminalSerialNumber
        {
            get { return _terminalSerialNumber; }
            set { _shouldSerialize["TerminalSerialNumber"] = true; _terminalSerialNumber = value; }
        }

        string _entryMode;
        /// <summary>
        /// Typed as string although its JSON name ends in "_id", so the value is kept and written
        /// as text.
        /// </summary>
        [JsonProperty("entry_mode_id")]
        public string EntryMode
        {
            get { return _entryMode; }
            set { _shouldSerialize["EntryMode"] = true; _entryMode = value; }
        }

        string _terminalId;
        [JsonProperty("terminal_id")]
        public string TerminalId
        {
            get { return _terminalId; }
            set { _shouldSerialize["TerminalId"] = true; _terminalId = value; }
        }

        string _quickInvoiceId;
        [JsonProperty("quick_invoice_id")]
        public string QuickInvoiceId
        {
            get { return _quickInvoiceId; }
            set { _shouldSerialize["QuickInvoiceId"] = true; _quickInvoiceId = value; }
        }

        string _achSecCode;
        [JsonProperty("ach_sec_code")]
        public string ACHSecCode
        {
            get { return _achSecCode; }
            set { _shouldSerialize["ACHSecCode"] = true; _achSecCode = value; }
        }

        string _hostedPaymentPageId;
        [JsonProperty("hosted_payment_page_id")]
        public string HostedPaymentPageId
        {
            get { return _hostedPaymentPageId; }
            set { _shouldSerialize["HostedPaymentPageId"] = true; _hostedPaymentPageId = value; }
        }

        int _trxSourceId;
        /// <summary>
        /// Held as an int under "trx_source_id". It is omitted until assigned, even though its
        /// default is 0.
        /// </summary>
        [JsonProperty("trx_source_id")]
        public int TrxSourceId
        {
            get { return _trxSourceId; }
            set { _shouldSerialize["TrxSourceId"] = true; _trxSourceId = value; }
        }

        string _transactionBatchId;
        [JsonProperty("transaction_batch_id")]
        public string TransactionBatchId
        {
            get { return _transactionBatchId; }
            set { _shouldSerialize["TransactionBatchId"] = true; _transactionBatchId = value; }
        }

        string _emvReceiptData;
        /// <summary>
        /// The last flagged property. Like the others, "emv_receipt_data" is written only after
        /// assignment or an indexer flag of "EmvReceiptData".
        /// </summary>
        [JsonProperty("emv_receipt_data")]
        public string EmvReceiptData
        {
            get { return _emvReceiptData; }
            set { _shouldSerialize["EmvReceiptData"] = true; _emvReceiptData = value; }
        }
        #endregion

        #region Embedded objects
        /// <summary>
        /// Has no backing field, no flag entry and no ShouldSerializeContact method, so neither the
        /// flag map nor Reset affects it. Json.NET handles "contact" under its ordinary rules,
        /// whatever other fields are flagged.
        /// </summary>
        [JsonProperty("contact")]
        public ContactEntity Contact { get; set; }
        #endregion
    }
}

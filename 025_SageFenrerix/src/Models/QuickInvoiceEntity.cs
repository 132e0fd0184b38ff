/*
 * Models a quick invoice for an HTTP API and turns it into a request body that carries only the
 * fields the caller has set. Each setter of the field-backed properties records its property name
 * in a case-insensitive flag dictionary. Json.NET checks those flags through the matching
 * ShouldSerialize methods, and Reset clears the flags without touching the stored values.
 * GetContent picks the body format. With no file paths it wraps the entity in
 * QuickInvoiceRootEntity and writes JSON under a quickinvoice key. Otherwise it builds multipart
 * form data from the same flags plus each file's bytes. The remaining classes are wrappers and
 * response shapes for single invoices, invoice lists with metadata, and email send results.
 */
using System;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Reflection;
using System.Globalization;
using System.Text;
using Newtonsoft.Json;
using System.Net.Http.Headers;
using System.Collections.Generic;
using Sage.Fenrerix.Common;

namespace Sage.Fenrerix.Models
{
    /// <summary>
    /// Properties with private backing fields set a flag on every assignment, so serialization can
    /// tell "never assigned" apart from "assigned a default". For example, StatusId left alone is
    /// omitted, while StatusId = 0 is written as status_id 0. The navigation properties near the
    /// end have no flags and follow normal Json.NET rules.
    /// </summary>
    public class QuickInvoiceEntity : BaseEntityReset
    {
        /// <summary>
        /// Prefix for every multipart field name, so a title part is named quickinvoice[title] and
        /// the first file quickinvoice[files][0]. It matches the JSON root key written by
        /// QuickInvoiceRootEntity.
        /// </summary>
        private const string FormContentName = "quickinvoice";

        /// <summary>
        /// Keyed numeric entries; JSON writes the dictionary as one object, while form data posts
        /// each entry as a separate part named by its key.
        /// </summary>
        private Dictionary<string, System.Double> _itemList;
        private LinksEntity _links;
        private string _id;
        private string _locationId;
        private string _contactId;
        private string _invoiceNumber;
        private string _title;
        private string _itemHeader;
        private string _itemFooter;
        private string _dueDate;
        private string _expireDate;
        private string _email;
        private string _ccProductTransactionId;
        private string _achProductTransactionId;
        private string _createdUserId;
        private string _modifiedUserId;
        private string _note;
        private string _notificationEmail;
        private string _customerId;
        private string _ssnLastFour;
        private string _driversLicenseNumber;
        private string _driversLicenseState;
        private string _dateOfBirthYear;
        private System.Double _amountDue;
        private System.Double _remainingBalance;
        private System.Double _singlePaymentMinimumAmount;
        private System.Double _singlePaymentMaximumAmount;
        private System.Int32 _statusId;
        private System.Int32 _paymentStatusId;
        private System.Int32 _notificationDaysBeforeDueDate;
        private System.Int32 _notificationDaysAfterDueDate;
        private System.Int32 _createdTs;
        private System.Int32 _modifiedTs;
        private System.Boolean _active;
        private System.Boolean _allowPartialPay;
        private System.Boolean _allowOverpayment;
        private System.Boolean _isActive;
        private System.Boolean _notificationOnDueDate;
        private System.Boolean _sendEmail;
        private System.Boolean _attachFilesToEmail;

        /// <summary>
        /// Maps property names to whether they are sent. Setters insert true, the indexer can write
        /// true or false for any name, and Reset empties it. Comparison ignores case, so "title"
        /// and "Title" address one entry, but the stored key keeps the casing of its first
        /// insertion, which GetFormContent later resolves back to a property by reflection.
        /// </summary>
        private Dictionary<string, System.Boolean> _shouldSerialize = new Dictionary<string, System.Boolean>(StringComparer.OrdinalIgnoreCase);

        public QuickInvoiceEntity()
        {
        }

        /// <summary>
        ///     Gets the string content of a single QuickInvoice
        /// </summary>
        /// <returns>
        ///     The string content of a single QuickInvoice
        /// </returns>
        private StringContent GetJsonContent()
        {
            // Null handling applies to members that pass their ShouldSerialize check and to
            // members that have none, such as Contact or Transactions, so unset navigation objects
            // are left out of the JSON.
            JsonSerializer serializer = new JsonSerializer()
            {
                NullValueHandling = NullValueHandling.Ignore
            };

            // The writers are chained so the JSON text passes through a StreamWriter into an
            // in-memory buffer, which is then read back as a string.
            using (MemoryStream ms = new MemoryStream())
            using (StreamWriter sw = new StreamWriter(ms))
            using (JsonWriter writer = new JsonTextWriter(sw))
            {
                // Serializing through the root wrapper nests every field under a quickinvoice
                // object. Json.NET calls the ShouldSerialize methods per property, so setting only
                // Title and AmountDue yields an object containing just title and amount_due.
                serializer.Serialize(writer, new QuickInvoiceRootEntity(this));
                // Flushing pushes buffered text from both the JSON writer and the StreamWriter
                // into the stream. Without it, ToArray could see an empty or truncated buffer,
                // because the using blocks dispose only after the return value has been built.
                writer.Flush();
                // Decoding as UTF-8 matches the default encoding of a StreamWriter created without
                // an explicit one.
                return new StringContent(Encoding.UTF8.GetString(ms.ToArray()), Encoding.UTF8, "application/json");
            }
        }

        /// <summary>
        /// Builds the multipart body used when file paths are attached: one string part per flagged
        /// property, one part per item list entry, then one part per file. Properties whose flag is
        /// false, that lack a JsonProperty attribute, or that hold null produce no part.
        /// </summary>
        private MultipartFormDataContent GetFormContent()
        {
            // Validation of the file list runs before any part is created or any file is read.
            Common.Utility.ValidateFiles(Files);

            MultipartFormDataContent formContent = new MultipartFormDataContent();

            // Part order follows the enumeration order of the flag dictionary.
            foreach (KeyValuePair<string, System.Boolean> kvp in _shouldSerialize)
            {
                if (kvp.Value == true)
                {
                    // Reflection lookup by name is case-sensitive by default, so each flagged key
                    // has to match a public property name exactly to be found here.
                    PropertyInfo property = GetType().GetProperty(kvp.Key);

                    // The wire name comes from the JsonProperty attribute, so form names and JSON
                    // names stay identical; for AmountDue this gives amount_due.
                    JsonPropertyAttribute attribute = System.Linq.Enumerable.FirstOrDefault(property.GetCustomAttributes(typeof(JsonPropertyAttribute), inherit: true)) as JsonPropertyAttribute;

                    if (attribute != null)
                    {
                        // Item list entries are expanded into separate parts rather than converted
                        // as one value. For example, an entry with key A and value 12.5 becomes a
                        // part named quickinvoice[item_list][A] with content 12.5.
                        if (kvp.Key.Equals("ItemList"))
                        {
                            foreach (var item in _itemList)
                            {

                                // Invariant culture keeps a dot as the decimal separator whatever
                                // the machine's locale is.
                                StringContent scItemList = new StringContent(item.Value.ToString(CultureInfo.InvariantCulture));

                                string itemList = FormContentName + "[" + attribute.PropertyName + "]" + "[" + item.Key + "]";

                                formContent.Add(scItemList, itemList);
                            }
                            continue;
                        }
                        else
                        {
                            // Value-type properties such as StatusId come back boxed and are never
                            // null, so a flagged number is always sent, even when it is 0.
                            object val = property.GetValue(this);

                            // A flagged string that was set to null produces no part, which
                            // matches the JSON path where null values are ignored.
                            if (val == null)
                            {
                                continue;
                            }

                            // Booleans are sent as 1 or 0 instead of True or False. For example,
                            // AllowPartialPay = true becomes quickinvoice[allow_partial_pay] with
                            // content 1. The BoolConverter attributes play no part in this path.
                            if (val.GetType() == typeof(bool))
                            {
                                val = (bool)val == true ? 1 : 0;
                            }

                            // Invariant formatting makes numbers identical on every machine, e.g.
                            // AmountDue 1234.5 is sent as 1234.5 rather than with a comma.
                            StringContent value = new StringContent(Convert.ToString(val, CultureInfo.InvariantCulture));

                            // The field name follows the bracket convention prefix[json_name],
                            // e.g. quickinvoice[due_date].
                            string itemValue = FormContentName + "[" + attribute.PropertyName + "]";

                            formContent.Add(value, itemValue);
                        }

                    }

                }
            }
            // Files are appended after all field parts and indexed by their position in Files, so
            // the first path becomes quickinvoice[files][0] and the second quickinvoice[files][1].
            for (System.Int32 n = 0; n < Files.Count; n++)
            {
                string file = Files[n];
                // Each file is read fully into memory, so a missing or unreadable path throws from
                // ReadAllBytes at this point.
                ByteArrayContent content = new ByteArrayContent(File.ReadAllBytes(file));
                // Every file part carries the PDF media type, regardless of the file's extension
                // or content.
                content.Headers.ContentType = new MediaTypeHeaderValue("application/pdf");
                // The path string, as given by the caller, becomes the part's file name.
                formContent.Add(content, string.Format("{0}[files][{1}]", FormContentName, n), file);
            }
            return formContent;
        }
        
        /// <summary>
        ///     Reset the shouldSerialize dictionary
        /// </summary>
        public override void Reset()
        {
            // Only the flags are cleared. Stored values stay readable through the getters but are
            // not sent again until their setters run. The indexer getter throws for any name until
            // that name is set again.
            _shouldSerialize.Clear();
        }

        /// <summary>
        /// Gets http content for the QuickInvoice.
        /// </summary>
        public HttpContent GetContent()
        {
            // An empty Files list selects a JSON body. Any file path switches the whole request to
            // multipart form data, so the field values then travel as form parts instead of JSON.
            return Files.Count == 0 ? (HttpContent)this.GetJsonContent() : this.GetFormContent();
        }

        /// <summary>
        /// Json.NET finds methods named ShouldSerialize plus a property name and calls them to
        /// decide whether to write that property. This method and each one below return true only
        /// when the flag exists and is true. The ContainsKey check makes a name that was never set,
        /// or was cleared by Reset, count as false instead of throwing.
        /// </summary>
        public bool ShouldSerializeId()
        {
            return this._shouldSerialize.ContainsKey("Id") && this._shouldSerialize["Id"];
        }

        public bool ShouldSerializeLocationId()
        {
            return this._shouldSerialize.ContainsKey("LocationId") && this._shouldSerialize["LocationId"];
        }

        public bool ShouldSerializeContactId()
        {
            return this._shouldSerialize.ContainsKey("ContactId") && this._shouldSerialize["ContactId"];
        }

        public bool ShouldSerializeInvoiceNumber()
        {
            return this._shouldSerialize.ContainsKey("InvoiceNumber") && this._shouldSerialize["InvoiceNumber"];
        }

        public bool ShouldSerializeTitle()
        {
            return this._shouldSerialize.ContainsKey("Title") && this._shouldSerialize["Title"];
        }

        public bool ShouldSerializeItemHeader()
        {
            return this._shouldSerialize.ContainsKey("ItemHeader") && this._shouldSerialize["ItemHeader"];
        }

        public bool ShouldSerializeItemList()
        {
            return this._shouldSerialize.ContainsKey("ItemList") && this._shouldSerialize["ItemList"];
        }

        public bool ShouldSerializeItemFooter()
        {
            return this._shouldSerialize.ContainsKey("ItemFooter") && this._shouldSerialize["ItemFooter"];
        }

        public bool ShouldSerializeStatusId()
        {
            return this._shouldSerialize.ContainsKey("StatusId") && this._shouldSerialize["StatusId"];
        }

        public bool ShouldSerializePaymentStatusId()
        {
            return this._shouldSerialize.ContainsKey("PaymentStatusId") && this._shouldSerialize["PaymentStatusId"];
        }

        public bool ShouldSerializeAmountDue()
        {
            return this._shouldSerialize.ContainsKey("AmountDue") && this._shouldSerialize["AmountDue"];
        }

        public bool ShouldSerializeRemainingBalance()
        {
            return this._shouldSerialize.ContainsKey("RemainingBalance") && this._shouldSerialize["RemainingBalance"];
        }

        public bool ShouldSerializeDueDate()
        {
            return this._shouldSerialize.ContainsKey("DueDate") && this._shouldSerialize["DueDate"];
        }

        public bool ShouldSerializeExpireDate()
        {
            return this._shouldSerialize.ContainsKey("ExpireDate") && this._shouldSerialize["ExpireDate"];
        }

        public bool ShouldSerializeEmail()
        {
            return this._shouldSerialize.ContainsKey("Email") && this._shouldSerialize["Email"];
        }

        public bool ShouldSerializeAllowPartialPay()
        {
            return this._shouldSerialize.ContainsKey("AllowPartialPay") && this._shouldSerialize["AllowPartialPay"];
        }

        public bool ShouldSerializeSinglePaymentMinimumAmount()
        {
            return this._shouldSerialize.ContainsKey("SinglePaymentMinimumAmount") && this._shouldSerialize["SinglePaymentMinimumAmount"];
        }

        public bool ShouldSerializeSinglePaymentMaximumAmount()
        {
            return this._shouldSerialize.ContainsKey("SinglePaymentMaximumAmount") && this._shouldSerialize["SinglePaymentMaximumAmount"];
        }

        public bool ShouldSerializeAllowOverpayment()
        {
            return this._shouldSerialize.ContainsKey("AllowOverpayment") && this._shouldSerialize["AllowOverpayment"];
        }

        public bool ShouldSerializeNotificationDaysBeforeDueDate()
        {
            return this._shouldSerialize.ContainsKey("NotificationDaysBeforeDueDate") && this._shouldSerialize["NotificationDaysBeforeDueDate"];
        }

        public bool ShouldSerializeNotificationOnDueDate()
        {
            return this._shouldSerialize.ContainsKey("NotificationOnDueDate") && this._shouldSerialize["NotificationOnDueDate"];
        }

        public bool ShouldSerializeNotificationDaysAfterDueDate()
        {
            return this._shouldSerialize.ContainsKey("NotificationDaysAfterDueDate") && this._shouldSerialize["NotificationDaysAfterDueDate"];
        }

        public bool ShouldSerializeCcProductTransactionId()
        {
            return this._shouldSerialize.ContainsKey("CcProductTransactionId") && this._shouldSerialize["CcProductTransactionId"];
        }

        public bool ShouldSerializeAchProductTransactionId()
        {
            return this._shouldSerialize.ContainsKey("AchProductTransactionId") && this._shouldSerialize["AchProductTransactionId"];
        }

        public bool ShouldSerializeActive()
        {
            return this._shouldSerialize.ContainsKey("Active") && this._shouldSerialize["Active"];
        }

        public bool ShouldSerializeIsActive()
        {
            return this._shouldSerialize.ContainsKey("IsActive") && this._shouldSerialize["IsActive"];
        }

        public bool ShouldSerializeCreatedTs()
        {
            return this._shouldSerialize.ContainsKey("CreatedTs") && this._shouldSerialize["CreatedTs"];
        }

        public bool ShouldSerializeCreatedUserId()
        {
            return this._shouldSerialize.ContainsKey("CreatedUserId") && this._shouldSerialize["CreatedUserId"];
        }

        public bool ShouldSerializeModifiedTs()
        {
            return this._shouldSerialize.ContainsKey("ModifiedTs") && this._shouldSerialize["ModifiedTs"];
        }

        public bool ShouldSerializeModifiedUserId()
        {
            return this._shouldSerialize.ContainsKey("ModifiedUserId") && this._shouldSerialize["ModifiedUserId"];
        }

        public bool ShouldSerializeNote()
        {
            return this._shouldSerialize.ContainsKey("Note") && this._shouldSerialize["Note"];
        }

        public bool ShouldSerializeNotificationEmail()
        {
            return this._shouldSerialize.ContainsKey("NotificationEmail") && this._shouldSerialize["NotificationEmail"];
        }

        /// <summary>
        /// Links is written under the _links key, but its flag is stored as Links, like the other
        /// fields.
        /// </summary>
        public bool ShouldSerializeLinks()
        {
            return this._shouldSerialize.ContainsKey("Links") && this._shouldSerialize["Links"];
        }

        public bool ShouldSerializeCustomerId()
        {
            return this._shouldSerialize.ContainsKey("CustomerId") && this._shouldSerialize["CustomerId"];
        }

        public bool ShouldSerializeDriversLicenseNumber()
        {
            return this._shouldSerialize.ContainsKey("DriversLicenseNumber") && this._shouldSerialize["DriversLicenseNumber"];
        }

        public bool ShouldSerializeDriversLicenseState()
        {
            return this._shouldSerialize.ContainsKey("DriversLicenseState") && this._shouldSerialize["DriversLicenseState"];
        }

        public bool ShouldSerializeDateOfBirthYear()
        {
            return this._shouldSerialize.ContainsKey("DateOfBirthYear") && this._shouldSerialize["DateOfBirthYear"];
        }

        public bool ShouldSerializeSsnLastFour()
        {
            return this._shouldSerialize.ContainsKey("SsnLastFour") && this._shouldSerialize["SsnLastFour"];
        }

        public bool ShouldSerializeSendEmail()
        {
            return this._shouldSerialize.ContainsKey("SendEmail") && this._shouldSerialize["SendEmail"];
        }

        public bool ShouldSerializeAttachFilesToEmail()
        {
            return this._shouldSerialize.ContainsKey("AttachFilesToEmail") && this._shouldSerialize["AttachFilesToEmail"];
        }


        /// <summary>
        /// Every setter below flags its property before storing the value, so assigning null, or a
        /// value equal to the current one, still marks the property for sending.
        /// </summary>
        [JsonProperty("id")]
        public string Id
        {
            get { return this._id; }
            set
            {
                this._shouldSerialize["Id"] = true;
                this._id = value;
            }
        }

        [JsonProperty("location_id")]
        public string LocationId
        {
            get { return this._locationId; }
            set
            {
                this._shouldSerialize["LocationId"] = true;
                this._locationId = value;
            }
        }

        [JsonProperty("contact_id")]
        public string ContactId
        {
            get { return this._contactId; }
            set
            {
                this._shouldSerialize["ContactId"] = true;
                this._contactId = value;
            }
        }

        [JsonProperty("invoice_number")]
        public string InvoiceNumber
        {
            get { return this._invoiceNumber; }
            set
            {
                this._shouldSerialize["InvoiceNumber"] = true;
                this._invoiceNumber = value;
            }
        }

        [JsonProperty("title")]
        public string Title
        {
            get { return this._title; }
            set
            {
                this._shouldSerialize["Title"] = true;
                this._title = value;
            }
        }

        [JsonProperty("item_header")]
        public string ItemHeader
        {
            get { return this._itemHeader; }
            set
            {
                this._shouldSerialize["ItemHeader"] = true;
                this._itemHeader = value;
            }
        }

        /// <summary>
        /// The setter stores the dictionary reference itself. Entries added to that same instance
        /// afterwards are still picked up at serialization time without reassigning the property.
        /// </summary>
        [JsonProperty("item_list")]
        public Dictionary<string, System.Double> ItemList
        {
            get { return this._itemList; }
            set
            {
                this._shouldSerialize["ItemList"] = true;
                this._itemList = value;
            }
        }

        [JsonProperty("item_footer")]
        public string ItemFooter
        {
            get { return this._itemFooter; }
            set
            {
                this._shouldSerialize["ItemFooter"] = true;
                this._itemFooter = value;
            }
        }

        /// <summary>
        /// Numeric fields have no null state, so only the flag separates an untouched 0 from an
        /// explicit 0.
        /// </summary>
        [JsonProperty("status_id")]
        public System.Int32 StatusId
        {
            get { return this._statusId; }
            set
            {
                this._shouldSerialize["StatusId"] = true;
                this._statusId = value;
            }
        }

        [JsonProperty("payment_status_id")]
        public System.Int32 PaymentStatusId
        {
            get { return this._paymentStatusId; }
            set
            {
                this._shouldSerialize["PaymentStatusId"] = true;
                this._paymentStatusId = value;
            }
        }

        [JsonProperty("amount_due")]
        public System.Double AmountDue
        {
            get { return this._amountDue; }
            set
            {
                this._shouldSerialize["AmountDue"] = true;
                this._amountDue = value;
            }
        }

        [JsonProperty("remaining_balance")]
        public System.Double RemainingBalance
        {
            get { return this._remainingBalance; }
            set
            {
                this._shouldSerialize["RemainingBalance"] = true;
                this._remainingBalance = value;
            }
        }

        [JsonProperty("due_date")]
        public string DueDate
        {
            get { return this._dueDate; }
            set
            {
                this._shouldSerialize["DueDate"] = true;
                this._dueDate = value;
            }
        }

        [JsonProperty("expire_date")]
        public string ExpireDate
        {
            get { return this._expireDate; }
            set
            {
                this._shouldSerialize["ExpireDate"] = true;
                this._expireDate = value;
            }
        }

        [JsonProperty("email")]
        public string Email
        {
            get { return this._email; }
            set
            {
                this._shouldSerialize["Email"] = true;
                this._email = value;
            }
        }

        /// <summary>
        /// In JSON this value goes through BoolConverter, while the form path converts it to 1 or 0
        /// in GetFormContent.
        /// </summary>
        [JsonProperty("allow_partial_pay")]
        [JsonConverter(typeof(BoolConverter))]
        public System.Boolean AllowPartialPay
        {
            get { return this._allowPartialPay; }
            set
            {
                this._shouldSerialize["AllowPartialPay"] = true;
                this._allowPartialPay = value;
            }
        }

        [JsonProperty("single_payment_min_amount")]
        public System.Double SinglePaymentMinimumAmount
        {
            get { return this._singlePaymentMinimumAmount; }
            set
            {
                this._shouldSerialize["SinglePaymentMinimumAmount"] = true;
                this._singlePaymentMinimumAmount = value;
            }
        }

        [JsonProperty("single_payment_max_amount")]
        public System.Double SinglePaymentMaximumAmount
        {
            get { return this._singlePaymentMaximumAmount; }
            set
            {
                this._shouldSerialize["SinglePaymentMaximumAmount"] = true;
                this._singlePaymentMaximumAmount = value;
            }
        }

        [JsonProperty("allow_overpayment")]
        [JsonConverter(typeof(BoolConverter))]
        public System.Boolean AllowOverpayment
        {
            get { return this._allowOverpayment; }
            set
            {
                this._shouldSerialize["AllowOverpayment"] = true;
                this._allowOverpayment = value;
            }
        }

        [JsonProperty("notification_days_before_due_date")]
        public System.Int32 NotificationDaysBeforeDueDate
        {
            get { return this._notificationDaysBeforeDueDate; }
            set
            {
                this._shouldSerialize["NotificationDaysBeforeDueDate"] = true;
                this._notificationDaysBeforeDueDate = value;
            }
        }

        [JsonProperty("notification_on_due_date")]
        [JsonConverter(typeof(BoolConverter))]
        public System.Boolean NotificationOnDueDate
        {
            get { return this._notificationOnDueDate; }
            set
            {
                this._shouldSerialize["NotificationOnDueDate"] = true;
                this._notificationOnDueDate = value;
            }
        }

        [JsonProperty("notification_days_after_due_date")]
        public System.Int32 NotificationDaysAfterDueDate
        {
            get { return this._notificationDaysAfterDueDate; }
            set
            {
                this._shouldSerialize["NotificationDaysAfterDueDate"] = true;
                this._notificationDaysAfterDueDate = value;
            }
        }

        [JsonProperty("cc_product_transaction_id")]
        public string CcProductTransactionId
        {
            get { return this._ccProductTransactionId; }
            set
            {
                this._shouldSerialize["CcProductTransactionId"] = true;
                this._ccProductTransactionId = value;
            }
        }

        [JsonProperty("ach_product_transaction_id")]
        public string AchProductTransactionId
        {
            get { return this._achProductTransactionId; }
            set
            {
                this._shouldSerialize["AchProductTransactionId"] = true;
                this._achProductTransactionId = value;
            }
        }

        [JsonProperty("active")]
        [JsonConverter(typeof(BoolConverter))]
        public System.Boolean Active
        {
            get { return this._active; }
            set
            {
                this._shouldSerialize["Active"] = true;
                this._active = value;
            }
        }

        [JsonProperty("is_active")]
        [JsonConverter(typeof(BoolConverter))]
        public System.Boolean IsActive
        {
            get { return this._isActive; }
            set
            {
                this._shouldSerialize["IsActive"] = true;
                this._isActive = value;
            }
        }

        [JsonProperty("created_ts")]
        public System.Int32 CreatedTs
        {
            get { return this._createdTs; }
            set
            {
                this._shouldSerialize["CreatedTs"] = true;
                this._createdTs = value;
            }
        }

        [JsonProperty("created_user_id")]
        public string CreatedUserId
        {
            get { return this._createdUserId; }
            set
            {
                this._shouldSerialize["CreatedUserId"] = true;
                this._createdUserId = value;
            }
        }

        [JsonProperty("modified_ts")]
        public System.Int32 ModifiedTs
        {
            get { return this._modifiedTs; }
            set
            {
                this._shouldSerialize["ModifiedTs"] = true;
                this._modifiedTs = value;
            }
        }

        [JsonProperty("modified_user_id")]
        public string ModifiedUserId
        {
            get { return this._modifiedUserId; }
            set
            {
                this._shouldSerialize["ModifiedUserId"] = true;
                this._modifiedUserId = value;
            }
        }

        [JsonProperty("note")]
        public string Note
        {
            get { return this._note; }
            set
            {
                this._shouldSerialize["Note"] = true;
                this._note = value;
            }
        }

        [JsonProperty("notification_email")]
        public string NotificationEmail
        {
            get { return this._notificationEmail; }
            set
            {
                this._shouldSerialize["NotificationEmail"] = true;
                this._notificationEmail = value;
            }
        }

        [JsonProperty("_links")]
        public LinksEntity Links
        {
            get { return this._links; }
            set
            {
                this._shouldSerialize["Links"] = true;
                this._links = value;
            }
        }

        /// <summary>
        /// Reads or writes a flag directly by property name. For example, setting "Title" to false
        /// keeps the stored title but leaves it out of both JSON and form bodies. Reading a name
        /// that was never set, or was cleared by Reset, throws KeyNotFoundException. The lookup
        /// ignores case.
        /// </summary>
        [JsonIgnore]
        public Boolean this[string propertyName]
        {
            get { return this._shouldSerialize[propertyName]; }
            set { this._shouldSerialize[propertyName] = value; }
        }
        [JsonProperty("customer_id")]
        public string CustomerId
        {
            get { return this._customerId; }
            set
            {
                this._shouldSerialize["CustomerId"] = true;
                this._customerId = value;
            }
        }

        [JsonProperty("dl_number")]
        public string DriversLicenseNumber
        {
            get { return this._driversLicenseNumber; }
            set
            {
                this._shouldSerialize["DriversLicenseNumber"] = true;
                this._driversLicenseNumber = value;
            }
        }

        [JsonProperty("dl_state")]
        public string DriversLicenseState
        {
            get { return this._driversLicenseState; }
            set
            {
                this._shouldSerialize["DriversLicenseState"] = true;
                this._driversLicenseState = value;
            }
        }

        [JsonProperty("dob_year")]
        public string DateOfBirthYear
        {
            get { return this._dateOfBirthYear; }
            set
            {
                this._shouldSerialize["DateOfBirthYear"] = true;
                this._dateOfBirthYear = value;
            }
        }

        [JsonProperty("ssn4")]
        public string SsnLastFour
        {
            get { return this._ssnLastFour; }
            set
            {
                this._shouldSerialize["SsnLastFour"] = true;
                this._ssnLastFour = value;
            }
        }

        [JsonProperty("send_email")]
        [JsonConverter(typeof(BoolConverter))]
        public System.Boolean SendEmail
        {
            get { return this._sendEmail; }
            set
            {
                this._shouldSerialize["SendEmail"] = true;
                this._sendEmail = value;
            }
        }

        [JsonProperty("attach_files_to_email")]
        [JsonConverter(typeof(BoolConverter))]
        public System.Boolean AttachFilesToEmail
        {
            get { return this._attachFilesToEmail; }
            set
            {
                this._shouldSerialize["AttachFilesToEmail"] = true;
                this._attachFilesToEmail = value;
            }
        }


        /// <summary>
        /// This and the following navigation properties have no flag and no ShouldSerialize method.
        /// JSON output includes them whenever they are non-null, and form output never includes
        /// them, because only flagged names are visited there.
        /// </summary>
        [JsonProperty("transactions")]
        public List<TransactionEntity> Transactions { get; set; }

        [JsonProperty("contact")]
        public ContactEntity Contact { get; set; }

        [JsonProperty("location")]
        public LocationEntity Location { get; set; }


        [JsonProperty("created_user")]
        public UserEntity CreatedUser { get; set; }

        /// <summary>
        /// JsonIgnore keeps local file paths out of JSON entirely, which leaves the files key to
        /// Attachments. The list is created once and has no setter: callers add paths to it, and
        /// its count decides the body format in GetContent.
        /// </summary>
        [JsonIgnore]
        [JsonProperty("files")]
        public IList<string> Files { get; } = new List<string>();

        /// <summary>
        /// Binds the files key of JSON, holding file records rather than local paths.
        /// </summary>
        [JsonProperty("files")]
        public List<FileEntity> Attachments { get; set; }
    }

    /// <summary>
    /// Wrapper whose single quickinvoice property forms the outer object of the request JSON and of
    /// single-invoice response JSON.
    /// </summary>
    public class QuickInvoiceRootEntity : BaseEntity
    {
        /// <summary>
        /// The parameterless constructor leaves QuickInvoice non-null even when nothing is assigned
        /// to it.
        /// </summary>
        public QuickInvoiceRootEntity()
        {
            QuickInvoice = new QuickInvoiceEntity();
        }

        public QuickInvoiceRootEntity(QuickInvoiceEntity quickInvoice)
        {
            // Null is rejected, so GetJsonContent always serializes a real entity inside the
            // wrapper.
            QuickInvoice = quickInvoice ?? throw new ArgumentNullException(nameof(quickInvoice));
        }

        [JsonProperty("quickinvoice")]
        public QuickInvoiceEntity QuickInvoice { get; set; }
    }

    /// <summary>
    /// List response shape, with the invoices under quickinvoices and accompanying metadata under
    /// meta.
    /// </summary>
    public class QuickInvoicesRootEntity
    {
        public QuickInvoicesRootEntity()
        {
            // Starting with an empty list lets callers iterate QuickInvoices without a null check
            // when the response held no invoices key.
            QuickInvoices = new List<QuickInvoiceEntity>();
        }

        [JsonProperty("quickinvoices")]
        public List<QuickInvoiceEntity> QuickInvoices { get; set; }

        [JsonProperty("meta")]
        public MetaEntity MetaData { get; set; }
    }

    /// <summary>
    /// Response shape for an email send of an invoice; the success flag is read through
    /// BoolConverter.
    /// </summary>
    public class QuickInvoiceEmailResponseEntity: BaseEntity
    {
        [JsonProperty("id")]
        public string Id { get; set; }

        [JsonProperty("email_log_id")]
        public string EmailLogId { get; set; }

        [JsonProperty("success")]
        [JsonConverter(typeof(BoolConverter))]
        public bool Success { get; set; }

        [JsonProperty("email")]
        public string Email { get; set; }

    }

    /// <summary>
    /// Wraps the email response under the quickinvoice key, the same root key used for invoice
    /// bodies.
    /// </summary>
    public class QuickInvoiceEmailResponseRootEntity : BaseEntity
    {
        public QuickInvoiceEmailResponseRootEntity()
        {
            QuickInvoiceEmailResponse = new QuickInvoiceEmailResponseEntity();
        }

        public QuickInvoiceEmailResponseRootEntity(QuickInvoiceEmailResponseEntity quickInvoiceEmailResponse)
        {
            // Null is rejected, so the wrapper always holds a response object.
            QuickInvoiceEmailResponse = quickInvoiceEmailResponse ?? throw new ArgumentNullException(nameof(quickInvoiceEmailResponse));
        }

        [JsonProperty("quickinvoice")]
        public QuickInvoiceEmailResponseEntity QuickInvoiceEmailResponse { get; set; }
    }
}

/*
 * Models a location record whose JSON output includes only the properties assigned since
 * construction or the last Reset. Each setter flags its C# property name in a case-insensitive
 * dictionary, Json.NET consults the matching ShouldSerialize{Property} method before writing, and
 * Reset or the indexer clear and override those flags. Two pairs of methods read one shared flag:
 * the LocationApiId flag backs both ShouldSerializeLocationId and ShouldSerializeLocationApiId,
 * and the ContactEmailTrxReceiptDefault flag backs both ShouldSerializeEmailTrxReceipt and
 * ShouldSerializeContactEmailTrxReceiptDefault. Deserialization runs the setters, so fields read
 * from JSON are flagged as well.
 */
using System;
using System.Collections.Generic;

using Newtonsoft.Json;

namespace Sage.Fenrerix.Models
{
    public class LocationEntity : BaseEntityReset
    {
        #region Private Fields
        /// <summary>
        /// Backing fields; their values never decide output on their own, only the flags in
        /// _shouldSerialize do.
        /// </summary>
        LinksEntity _links;
        string _id;
        string _locationApiId;
        string _name;
        string _address1;
        string _address2;
        string _city;
        string _state;
        string _zip;
        string _officePhone;
        string _officeExtPhone;
        string _faxNumber;
        string _accountNumber;
        string _ticketHashKey;
        string _timeZone;
        string _locationApiKey;
        string _emailReplyTo;
        string _brandingDomainId;
        string _parentId;
        string _customField1;
        string _customField2;
        string _customField3;
        string _defaultCC;
        string _defaultAch;
        /// <summary>
        /// Numeric and bool fields default to 0 or false; an untouched default is omitted, while
        /// the same value assigned through its property is written.
        /// </summary>
        int _createdTs;
        int _modifiedTs;
        int _showContactNotes;
        int _showContactFiles;
        int _recurringNotificationDaysDefault;
        bool _contactEmailTrxReceiptDefault;
        #endregion

        #region Serialization Utilities
        /// <summary>
        /// This dictionary belongs to LocationEntity alone, separate from ContactEntity's; keys are
        /// C# property names such as "TimeZone", not JSON names such as "tz", and match ignoring
        /// case.
        /// </summary>
        Dictionary<string, bool> _shouldSerialize = new Dictionary<string, bool>(StringComparer.OrdinalIgnoreCase);
        /// <summary>
        /// Clearing makes every tracked property report false until it is reassigned, leaving
        /// stored values in place. Example: after deserializing a location, Reset followed by Name
        /// = "X" makes ToString write only "name".
        /// </summary>
        public override void Reset()
        {
            _shouldSerialize.Clear();
        }

        /// <summary>
        /// ContainsKey guards each lookup, so a property never assigned yields false rather than
        /// KeyNotFoundException.
        /// </summary>
        public bool ShouldSerializeId() { return _shouldSerialize.ContainsKey("Id") && _shouldSerialize["Id"]; }
        /// <summary>
        /// Reads the "LocationApiId" flag, so a "LocationId" entry written through the indexer has
        /// no effect here.
        /// </summary>
        public bool ShouldSerializeLocationId() { return _shouldSerialize.ContainsKey("LocationApiId") && _shouldSerialize["LocationApiId"]; }
        /// <summary>
        /// Json.NET calls this for the LocationApiId property, and it delegates to
        /// ShouldSerializeLocationId. Trace: LocationApiId = "abc" sets the "LocationApiId" flag,
        /// both methods return true, and "location_api_id": "abc" is written.
        /// </summary>
        public bool ShouldSerializeLocationApiId() { return ShouldSerializeLocationId(); }
        public bool ShouldSerializeName() { return _shouldSerialize.ContainsKey("Name") && _shouldSerialize["Name"]; }
        public bool ShouldSerializeAddress1() { return _shouldSerialize.ContainsKey("Address1") && _shouldSerialize["Address1"]; }
        public bool ShouldSerializeAddress2() { return _shouldSerialize.ContainsKey("Address2") && _shouldSerialize["Address2"]; }
        public bool ShouldSerializeCity() { return _shouldSerialize.ContainsKey("City") && _shouldSerialize["City"]; }
        public bool ShouldSerializeState() { return _shouldSerialize.ContainsKey("State") && _shouldSerialize["State"]; }
        /// <summary>
        /// Matched by the property name ZipCode, so the key is "ZipCode" while the JSON name is
        /// "zip".
        /// </summary>
        public bool ShouldSerializeZipCode() { return _shouldSerialize.ContainsKey("ZipCode") && _shouldSerialize["ZipCode"]; }
        public bool ShouldSerializeOfficePhone() { return _shouldSerialize.ContainsKey("OfficePhone") && _shouldSerialize["OfficePhone"]; }
        public bool ShouldSerializeOfficeExtPhone() { return _shouldSerialize.ContainsKey("OfficeExtPhone") && _shouldSerialize["OfficeExtPhone"]; }
        public bool ShouldSerializeFaxNumber() { return _shouldSerialize.ContainsKey("FaxNumber") && _shouldSerialize["FaxNumber"]; }
        public bool ShouldSerializeAccountNumber() { return _shouldSerialize.ContainsKey("AccountNumber") && _shouldSerialize["AccountNumber"]; }
        public bool ShouldSerializeTicketHashKey() { return _shouldSerialize.ContainsKey("TicketHashKey") && _shouldSerialize["TicketHashKey"]; }
        public bool ShouldSerializeTimeZone() { return _shouldSerialize.ContainsKey("TimeZone") && _shouldSerialize["TimeZone"]; }
        public bool ShouldSerializeCreatedTs() { return _shouldSerialize.ContainsKey("CreatedTs") && _shouldSerialize["CreatedTs"]; }
        public bool ShouldSerializeModifiedTs() { return _shouldSerialize.ContainsKey("ModifiedTs") && _shouldSerialize["ModifiedTs"]; }
        public bool ShouldSerializeLocationApiKey() { return _shouldSerialize.ContainsKey("LocationApiKey") && _shouldSerialize["LocationApiKey"]; }
        public bool ShouldSerializeEmailReplyTo() { return _shouldSerialize.ContainsKey("EmailReplyTo") && _shouldSerialize["EmailReplyTo"]; }
        public bool ShouldSerializeBrandingDomainId() { return _shouldSerialize.ContainsKey("BrandingDomainId") && _shouldSerialize["BrandingDomainId"]; }
        public bool ShouldSerializeParentId() { return _shouldSerialize.ContainsKey("ParentId") && _shouldSerialize["ParentId"]; }
        public bool ShouldSerializeCustomField1() { return _shouldSerialize.ContainsKey("CustomField1") && _shouldSerialize["CustomField1"]; }
        public bool ShouldSerializeCustomField2() { return _shouldSerialize.ContainsKey("CustomField2") && _shouldSerialize["CustomField2"]; }
        public bool ShouldSerializeCustomField3() { return _shouldSerialize.ContainsKey("CustomField3") && _shouldSerialize["CustomField3"]; }
        /// <summary>
        /// This reads the "ContactEmailTrxReceiptDefault" flag; the class has no EmailTrxReceipt
        /// property, so the flag set by ContactEmailTrxReceiptDefault's setter drives it.
        /// </summary>
        public bool ShouldSerializeEmailTrxReceipt() { return _shouldSerialize.ContainsKey("ContactEmailTrxReceiptDefault") && _shouldSerialize["ContactEmailTrxReceiptDefault"]; }
        /// <summary>
        /// Json.NET pairs this method with ContactEmailTrxReceiptDefault; it forwards to
        /// ShouldSerializeEmailTrxReceipt, so changing the key in that method changes both.
        /// </summary>
        public bool ShouldSerializeContactEmailTrxReceiptDefault() { return ShouldSerializeEmailTrxReceipt(); }
        public bool ShouldSerializeDefaultCC() { return _shouldSerialize.ContainsKey("DefaultCC") && _shouldSerialize["DefaultCC"]; }
        public bool ShouldSerializeDefaultAch() { return _shouldSerialize.ContainsKey("DefaultAch") && _shouldSerialize["DefaultAch"]; }
        public bool ShouldSerializeShowContactNotes() { return _shouldSerialize.ContainsKey("ShowContactNotes") && _shouldSerialize["ShowContactNotes"]; }
        public bool ShouldSerializeShowContactFiles() { return _shouldSerialize.ContainsKey("ShowContactFiles") && _shouldSerialize["ShowContactFiles"]; }
        public bool ShouldSerializeRecurringNotificationDaysDefault() { return _shouldSerialize.ContainsKey("RecurringNotificationDaysDefault") && _shouldSerialize["RecurringNotificationDaysDefault"]; }
        /// <summary>
        /// Links is tracked like the scalar fields, so a self link read from JSON is written back
        /// only while its flag stays set.
        /// </summary>
        public bool ShouldSerializeLinks() { return _shouldSerialize.ContainsKey("Links") && _shouldSerialize["Links"]; }
        #endregion

        #region Public Properties
        /// <summary>
        /// Each property below follows one shape: the setter flags its own C# name and stores the
        /// value, so any assignment, including null or a repeated value, marks it for output.
        /// </summary>
        [JsonProperty("id")]
        public string Id
        {
            get { return _id; }
            set
            {
                // A null assignment is still flagged; ToString drops it because it ignores nulls,
                // whereas a serializer that includes nulls would write "id": null.
                _shouldSerialize["Id"] = true;
                _id = value;
            }
        }

        [JsonProperty("location_api_id")]
        public string LocationApiId
        {
            get { return _locationApiId; }
            set
            {
                // Sets the "LocationApiId" key that both ShouldSerializeLocationId and
                // ShouldSerializeLocationApiId read.
                _shouldSerialize["LocationApiId"] = true;
                _locationApiId = value;
            }
        }

        [JsonProperty("name")]
        public string Name
        {
            get { return _name; }
            set
            {
                _shouldSerialize["Name"] = true;
                _name = value;
            }
        }

        [JsonProperty("address1")]
        public string Address1
        {
            get { return _address1; }
            set
            {
                _shouldSerialize["Address1"] = true;
                _address1 = value;
            }
        }

        [JsonProperty("address2")]
        public string Address2
        {
            get { return _address2; }
            set
            {
                _shouldSerialize["Address2"] = true;
                _address2 = value;
            }
        }

        [JsonProperty("city")]
        public string City
        {
            get { return _city; }
            set
            {
                _shouldSerialize["City"] = true;
                _city = value;
            }
        }

        [JsonProperty("state")]
        public string State
        {
            get { return _state; }
            set
            {
                _shouldSerialize["State"] = true;
                _state = value;
            }
        }

        [JsonProperty("zip")]
        public string ZipCode
        {
            get { return _zip; }
            set
            {
                _shouldSerialize["ZipCode"] = true;
                _zip = value;
            }
        }

        [JsonProperty("office_phone")]
        public string OfficePhone
        {
            get { return _officePhone; }
            set
            {
                _shouldSerialize["OfficePhone"] = true;
                _officePhone = value;
            }
        }

        [JsonProperty("office_ext_phone")]
        public string OfficeExtPhone
        {
            get { return _officeExtPhone; }
            set
            {
                _shouldSerialize["OfficeExtPhone"] = true;
                _officeExtPhone = value;
            }
        }

        /// <summary>
        /// FaxNumber maps to "fax" and TimeZone to "tz"; the flags still use the C# names.
        /// </summary>
        [JsonProperty("fax")]
        public string FaxNumber
        {
            get { return _faxNumber; }
            set
            {
                _shouldSerialize["FaxNumber"] = true;
                _faxNumber = value;
            }
        }

        [JsonProperty("account_number")]
        public string AccountNumber
        {
            get { return _accountNumber; }
            set
            {
                _shouldSerialize["AccountNumber"] = true;
                _accountNumber = value;
            }
        }

        [JsonProperty("ticket_hash_key")]
        public string TicketHashKey
        {
            get { return _ticketHashKey; }
            set
            {
                _shouldSerialize["TicketHashKey"] = true;
                _ticketHashKey = value;
            }
        }

        [JsonProperty("tz")]
        public string TimeZone
        {
            get { return _timeZone; }
            set
            {
                _shouldSerialize["TimeZone"] = true;
                _timeZone = value;
            }
        }

        /// <summary>
        /// Timestamps are stored as plain ints with no conversion; an assigned value is sent
        /// exactly as received or set.
        /// </summary>
        [JsonProperty("created_ts")]
        public int CreatedTs
        {
            get { return _createdTs; }
            set
            {
                _shouldSerialize["CreatedTs"] = true;
                _createdTs = value;
            }
        }

        [JsonProperty("modified_ts")]
        public int ModifiedTs
        {
            get { return _modifiedTs; }
            set
            {
                _shouldSerialize["ModifiedTs"] = true;
                _modifiedTs = value;
            }
        }

        /// <summary>
        /// ToString includes location_api_key and ticket_hash_key whenever their flags are set,
        /// since it applies the same ShouldSerialize checks as any other output.
        /// </summary>
        [JsonProperty("location_api_key")]
        public string LocationApiKey
        {
            get { return _locationApiKey; }
            set
            {
                _shouldSerialize["LocationApiKey"] = true;
                _locationApiKey = value;
            }
        }

        [JsonProperty("email_reply_to")]
        public string EmailReplyTo
        {
            get { return _emailReplyTo; }
            set
            {
                _shouldSerialize["EmailReplyTo"] = true;
                _emailReplyTo = value;
            }
        }

        [JsonProperty("branding_domain_id")]
        public string BrandingDomainId
        {
            get { return _brandingDomainId; }
            set
            {
                _shouldSerialize["BrandingDomainId"] = true;
                _brandingDomainId = value;
            }
        }

        [JsonProperty("parent_id")]
        public string ParentId
        {
            get { return _parentId; }
            set
            {
                _shouldSerialize["ParentId"] = true;
                _parentId = value;
            }
        }

        /// <summary>
        /// Custom fields map to "location_c1" through "location_c3", unlike ContactEntity's
        /// "contact_c" names, and are flagged as "CustomField1" through "CustomField3".
        /// </summary>
        [JsonProperty("location_c1")]
        public string CustomField1
        {
            get { return _customField1; }
            set
            {
                _shouldSerialize["CustomField1"] = true;
                _customField1 = value;
            }
        }

        [JsonProperty("location_c2")]
        public string CustomField2
        {
            get { return _customField2; }
            set
            {
                _shouldSerialize["CustomField2"] = true;
                _customField2 = value;
            }
        }

        [JsonProperty("location_c3")]
        public string CustomField3
        {
            get { return _customField3; }
            set
            {
                _shouldSerialize["CustomField3"] = true;
                _customField3 = value;
            }
        }

        [JsonProperty("contact_email_trx_receipt_default")]
        public bool ContactEmailTrxReceiptDefault
        {
            get { return _contactEmailTrxReceiptDefault; }
            set
            {
                // Sets the one flag read by both ShouldSerializeEmailTrxReceipt and
                // ShouldSerializeContactEmailTrxReceiptDefault; an assigned false is therefore
                // written, while an unassigned one is not.
                _shouldSerialize["ContactEmailTrxReceiptDefault"] = true;
                _contactEmailTrxReceiptDefault = value;
            }
        }

        [JsonProperty("default_cc")]
        public string DefaultCC
        {
            get { return _defaultCC; }
            set
            {
                _shouldSerialize["DefaultCC"] = true;
                _defaultCC = value;
            }
        }

        [JsonProperty("default_ach")]
        public string DefaultAch
        {
            get { return _defaultAch; }
            set
            {
                _shouldSerialize["DefaultAch"] = true;
                _defaultAch = value;
            }
        }

        /// <summary>
        /// ShowContactNotes and ShowContactFiles are ints, not bools, so whatever integer is
        /// assigned is sent unchanged once flagged.
        /// </summary>
        [JsonProperty("show_contact_notes")]
        public int ShowContactNotes
        {
            get { return _showContactNotes; }
            set
            {
                _shouldSerialize["ShowContactNotes"] = true;
                _showContactNotes = value;
            }
        }

        [JsonProperty("show_contact_files")]
        public int ShowContactFiles
        {
            get { return _showContactFiles; }
            set
            {
                _shouldSerialize["ShowContactFiles"] = true;
                _showContactFiles = value;
            }
        }

        [JsonProperty("recurring_notification_days_default")]
        public int RecurringNotificationDaysDefault
        {
            get { return _recurringNotificationDaysDefault; }
            set
            {
                _shouldSerialize["RecurringNotificationDaysDefault"] = true;
                _recurringNotificationDaysDefault = value;
            }
        }

        // =========
        // Linked obects
        // =========

        [JsonProperty("_links")]
        public LinksEntity Links
        {
            get { return _links; }
            set
            {
                _shouldSerialize["Links"] = true;
                _links = value;
            }
        }

        /// <summary>
        /// Exposes the flags by C# property name: this["Name"] = false hides an assigned Name, and
        /// this["Name"] = true writes Name even if it was never assigned, using its current value.
        /// </summary>
        [JsonIgnore]
        public bool this[string propertyName]
        {
            // Throws KeyNotFoundException for a name never assigned or flagged; JSON names such as
            // "tz" are not keys.
            get { return _shouldSerialize[propertyName]; }
            // To suppress the location API id, write the flag under "LocationApiId"; a
            // "LocationId" entry is stored but read by no ShouldSerialize method.
            set { _shouldSerialize[propertyName] = value; }
        }
        #endregion
    }
}

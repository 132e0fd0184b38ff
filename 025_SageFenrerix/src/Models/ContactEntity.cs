/*
 * Models a contact record that tracks which properties have been assigned, so its JSON output
 * carries only those fields. Each tracked setter records its property name as true in a
 * case-insensitive flag dictionary. Json.NET, by its ShouldSerialize{Property} convention, asks
 * the matching method before writing each property, so an unassigned property is skipped even when
 * it holds a default such as 0 or false. Reset clears every flag without touching stored values,
 * and the indexer reads or overrides single flags. Deserializing with Json.NET runs the setters,
 * so each property present in incoming JSON is flagged too.
 */
using System;
using System.Collections.Generic;

using Newtonsoft.Json;

namespace Sage.Fenrerix.Models
{
    public class ContactEntity : BaseEntityReset
    {
        #region Private Fields
        /// <summary>
        /// Backing fields hold values only; whether each is written to JSON is decided by the flags
        /// in _shouldSerialize, not by the field's content.
        /// </summary>
        LinksEntity _links;
        string _id;
        string _locationId;
        string _accountNumber;
        string _contactApiId;
        string _companyName;
        string _firstName;
        string _lastName;
        string _email;
        string _address;
        string _city;
        string _state;
        string _zip;
        string _homePhone;
        string _cellPhone;
        string _officePhone;
        string _officeExtPhone;
        string _dateOfBirth;
        string _headerMessage;
        string _customField1;
        string _customField2;
        string _customField3;
        /// <summary>
        /// The int, double and bool fields start at 0 or false; because output is flag-driven, an
        /// explicit 0 set through its property is written while the untouched default is not.
        /// </summary>
        int _createdTs;
        int _modifiedTs;
        int _headerMessageTypeId;
        int _updateIfExists;
        double _contactBalance;
        bool _emailTrxReceipt;
        #endregion

        #region Serialization Utilities
        /// <summary>
        /// Keys are C# property names such as "ZipCode", not JSON names such as "zip", and compare
        /// ignoring case, so "zipcode" hits the same entry. A key exists only after a setter or the
        /// indexer has written it.
        /// </summary>
        Dictionary<string, bool> _shouldSerialize = new Dictionary<string, bool>(StringComparer.OrdinalIgnoreCase);
        /// <summary>
        /// Empties the flag dictionary so no tracked property serializes until it is assigned
        /// again; stored values stay. For example, after reading a contact from JSON, calling Reset
        /// and then setting Email makes ToString emit only "email", plus any non-null CreatedUser,
        /// Location or User.
        /// </summary>
        public override void Reset()
        {
            _shouldSerialize.Clear();
        }

        /// <summary>
        /// Each ShouldSerialize method checks ContainsKey first, so a property never assigned
        /// returns false instead of throwing KeyNotFoundException; a flag present but set false
        /// through the indexer also returns false.
        /// </summary>
        public bool ShouldSerializeId() { return _shouldSerialize.ContainsKey("Id") && _shouldSerialize["Id"]; }
        public bool ShouldSerializeLocationId() { return _shouldSerialize.ContainsKey("LocationId") && _shouldSerialize["LocationId"]; }
        public bool ShouldSerializeAccountNumber() { return _shouldSerialize.ContainsKey("AccountNumber") && _shouldSerialize["AccountNumber"]; }
        public bool ShouldSerializeContactApiId() { return _shouldSerialize.ContainsKey("ContactApiId") && _shouldSerialize["ContactApiId"]; }
        public bool ShouldSerializeCompanyName() { return _shouldSerialize.ContainsKey("CompanyName") && _shouldSerialize["CompanyName"]; }
        public bool ShouldSerializeFirstName() { return _shouldSerialize.ContainsKey("FirstName") && _shouldSerialize["FirstName"]; }
        public bool ShouldSerializeLastName() { return _shouldSerialize.ContainsKey("LastName") && _shouldSerialize["LastName"]; }
        public bool ShouldSerializeEmail() { return _shouldSerialize.ContainsKey("Email") && _shouldSerialize["Email"]; }
        public bool ShouldSerializeAddress() { return _shouldSerialize.ContainsKey("Address") && _shouldSerialize["Address"]; }
        public bool ShouldSerializeCity() { return _shouldSerialize.ContainsKey("City") && _shouldSerialize["City"]; }
        public bool ShouldSerializeState() { return _shouldSerialize.ContainsKey("State") && _shouldSerialize["State"]; }
        /// <summary>
        /// Json.NET pairs this method with the ZipCode property by its C# name, so the key is
        /// "ZipCode" even though the JSON name is "zip".
        /// </summary>
        public bool ShouldSerializeZipCode() { return _shouldSerialize.ContainsKey("ZipCode") && _shouldSerialize["ZipCode"]; }
        public bool ShouldSerializeHomePhone() { return _shouldSerialize.ContainsKey("HomePhone") && _shouldSerialize["HomePhone"]; }
        public bool ShouldSerializeCellPhone() { return _shouldSerialize.ContainsKey("CellPhone") && _shouldSerialize["CellPhone"]; }
        public bool ShouldSerializeOfficePhone() { return _shouldSerialize.ContainsKey("OfficePhone") && _shouldSerialize["OfficePhone"]; }
        public bool ShouldSerializeOfficeExtPhone() { return _shouldSerialize.ContainsKey("OfficeExtPhone") && _shouldSerialize["OfficeExtPhone"]; }
        /// <summary>
        /// Without a flag, EmailTrxReceipt is left out rather than sent as false, so an unset
        /// receipt option stays distinct from an explicit false in the output.
        /// </summary>
        public bool ShouldSerializeEmailTrxReceipt() { return _shouldSerialize.ContainsKey("EmailTrxReceipt") && _shouldSerialize["EmailTrxReceipt"]; }
        public bool ShouldSerializeCreatedTs() { return _shouldSerialize.ContainsKey("CreatedTs") && _shouldSerialize["CreatedTs"]; }
        public bool ShouldSerializeModifiedTs() { return _shouldSerialize.ContainsKey("ModifiedTs") && _shouldSerialize["ModifiedTs"]; }
        public bool ShouldSerializeDateOfBirth() { return _shouldSerialize.ContainsKey("DateOfBirth") && _shouldSerialize["DateOfBirth"]; }
        public bool ShouldSerializeHeaderMessage() { return _shouldSerialize.ContainsKey("HeaderMessage") && _shouldSerialize["HeaderMessage"]; }
        public bool ShouldSerializeHeaderMessageTypeId() { return _shouldSerialize.ContainsKey("HeaderMessageTypeId") && _shouldSerialize["HeaderMessageTypeId"]; }
        public bool ShouldSerializeCustomField1() { return _shouldSerialize.ContainsKey("CustomField1") && _shouldSerialize["CustomField1"]; }
        public bool ShouldSerializeCustomField2() { return _shouldSerialize.ContainsKey("CustomField2") && _shouldSerialize["CustomField2"]; }
        public bool ShouldSerializeCustomField3() { return _shouldSerialize.ContainsKey("CustomField3") && _shouldSerialize["CustomField3"]; }
        public bool ShouldSerializeContactBalance() { return _shouldSerialize.ContainsKey("ContactBalance") && _shouldSerialize["ContactBalance"]; }
        public bool ShouldSerializeUpdateIfExists() { return _shouldSerialize.ContainsKey("UpdateIfExists") && _shouldSerialize["UpdateIfExists"]; }
        /// <summary>
        /// Covers only Links; CreatedUser, Location and User have no ShouldSerialize method and are
        /// written whenever the serializer's null handling allows.
        /// </summary>
        public bool ShouldSerializeLinks() { return _shouldSerialize.ContainsKey("Links") && _shouldSerialize["Links"]; }
        #endregion

        #region Public Properties
        /// <summary>
        /// Every tracked property follows this shape: the setter flags the property name and then
        /// stores the value, so any assignment, even of null or an unchanged value, marks the
        /// property for output.
        /// </summary>
        [JsonProperty("id")]
        public string Id
        {
            get { return _id; }
            set
            {
                // Assigning null still sets the flag; ToString drops the property anyway because
                // it ignores nulls, but a serializer that includes nulls would write "id": null.
                _shouldSerialize["Id"] = true;
                _id = value;
            }
        }

        [JsonProperty("location_id")]
        public string LocationId
        {
            get { return _locationId; }
            set
            {
                _shouldSerialize["LocationId"] = true;
                _locationId = value;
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

        [JsonProperty("contact_api_id")]
        public string ContactApiId
        {
            get { return _contactApiId; }
            set
            {
                _shouldSerialize["ContactApiId"] = true;
                _contactApiId = value;
            }
        }

        [JsonProperty("company_name")]
        public string CompanyName
        {
            get { return _companyName; }
            set
            {
                _shouldSerialize["CompanyName"] = true;
                _companyName = value;
            }
        }

        [JsonProperty("first_name")]
        public string FirstName
        {
            get { return _firstName; }
            set
            {
                _shouldSerialize["FirstName"] = true;
                _firstName = value;
            }
        }

        [JsonProperty("last_name")]
        public string LastName
        {
            get { return _lastName; }
            set
            {
                _shouldSerialize["LastName"] = true;
                _lastName = value;
            }
        }

        [JsonProperty("email")]
        public string Email
        {
            get { return _email; }
            set
            {
                _shouldSerialize["Email"] = true;
                _email = value;
            }
        }

        [JsonProperty("address")]
        public string Address
        {
            get { return _address; }
            set
            {
                _shouldSerialize["Address"] = true;
                _address = value;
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

        [JsonProperty("home_phone")]
        public string HomePhone
        {
            get { return _homePhone; }
            set
            {
                _shouldSerialize["HomePhone"] = true;
                _homePhone = value;
            }
        }

        [JsonProperty("cell_phone")]
        public string CellPhone
        {
            get { return _cellPhone; }
            set
            {
                _shouldSerialize["CellPhone"] = true;
                _cellPhone = value;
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

        [JsonProperty("email_trx_receipt")]
        public bool EmailTrxReceipt
        {
            get { return _emailTrxReceipt; }
            set
            {
                _shouldSerialize["EmailTrxReceipt"] = true;
                _emailTrxReceipt = value;
            }
        }

        /// <summary>
        /// Created and modified timestamps are plain ints with no conversion, so the JSON number is
        /// stored and emitted as is.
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

        [JsonProperty("date_of_birth")]
        public string DateOfBirth
        {
            get { return _dateOfBirth; }
            set
            {
                _shouldSerialize["DateOfBirth"] = true;
                _dateOfBirth = value;
            }
        }

        [JsonProperty("header_message")]
        public string HeaderMessage
        {
            get { return _headerMessage; }
            set
            {
                _shouldSerialize["HeaderMessage"] = true;
                _headerMessage = value;
            }
        }

        [JsonProperty("header_message_type_id")]
        public int HeaderMessageTypeId
        {
            get { return _headerMessageTypeId; }
            set
            {
                _shouldSerialize["HeaderMessageTypeId"] = true;
                _headerMessageTypeId = value;
            }
        }

        /// <summary>
        /// The three custom fields map to "contact_c1" through "contact_c3" but are flagged under
        /// "CustomField1" through "CustomField3", the names the indexer expects.
        /// </summary>
        [JsonProperty("contact_c1")]
        public string CustomField1
        {
            get { return _customField1; }
            set
            {
                _shouldSerialize["CustomField1"] = true;
                _customField1 = value;
            }
        }

        [JsonProperty("contact_c2")]
        public string CustomField2
        {
            get { return _customField2; }
            set
            {
                _shouldSerialize["CustomField2"] = true;
                _customField2 = value;
            }
        }

        [JsonProperty("contact_c3")]
        public string CustomField3
        {
            get { return _customField3; }
            set
            {
                _shouldSerialize["CustomField3"] = true;
                _customField3 = value;
            }
        }

        /// <summary>
        /// ContactBalance is a double, so an assigned 0 is still written once flagged, as 0.0.
        /// </summary>
        [JsonProperty("contact_balance")]
        public double ContactBalance
        {
            get { return _contactBalance; }
            set
            {
                _shouldSerialize["ContactBalance"] = true;
                _contactBalance = value;
            }
        }

        /// <summary>
        /// UpdateIfExists is an int rather than a bool; whatever integer is assigned is sent
        /// unchanged once flagged.
        /// </summary>
        [JsonProperty("update_if_exists")]
        public int UpdateIfExists
        {
            get { return _updateIfExists; }
            set
            {
                _shouldSerialize["UpdateIfExists"] = true;
                _updateIfExists = value;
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
        /// Untracked auto-properties: ToString writes them whenever they are non-null, and Reset
        /// has no effect on them.
        /// </summary>
        [JsonProperty("created_user")]
        public UserEntity CreatedUser { get; set; }

        [JsonProperty("location")]
        public LocationEntity Location { get; set; }

        [JsonProperty("user")]
        public UserEntity User { get; set; }

        /// <summary>
        /// Setting this["Email"] = false hides Email even after it was assigned, and setting true
        /// includes a property never assigned, writing its current value.
        /// </summary>
        [JsonIgnore]
        public bool this[string propertyName]
        {
            // Reading a name never assigned or flagged throws KeyNotFoundException, unlike the
            // ShouldSerialize methods; JSON names such as "first_name" are not keys and throw too.
            get { return _shouldSerialize[propertyName]; }
            // Writing adds or overwrites the entry, so a name that matches no ShouldSerialize
            // method is stored but changes no output.
            set { _shouldSerialize[propertyName] = value; }
        }
        #endregion
    }
}

/*
 * Models a user for JSON so that a request carries only the properties that have been assigned.
 * Every property setter records its property name as true in one shared case-insensitive
 * dictionary. Json.NET calls each ShouldSerialize method to decide whether to write the matching
 * property, and those methods return true only for a recorded name. Deserialization goes through
 * the same setters, so every key present in a response is recorded as well. Reset clears the
 * record so that later assignments define the next payload, and the indexer reads or overrides a
 * single entry directly.
 */
namespace Sage.Fenrerix.Models
{
    using System;
    using System.Collections.Generic;
    using Newtonsoft.Json;

    /// <summary>
    /// Represents a user.
    /// </summary>
    public class UserEntity : BaseEntityReset
    {
        #region Fields

        /// <summary>
        /// The nested entities are written as JSON objects and, like every other property, are
        /// included only after their setter has been called.
        /// </summary>
        private UiPrefsEntity _uiPrefs;
        private LinksEntity _links;

        /// <summary>
        /// Backing fields, each read and written through exactly one property below. Only the
        /// property setters record a name for serialization, so assigning one of these fields
        /// directly inside the class changes the value without making it eligible for output.
        /// </summary>
        private DateTime _currentDateTime;
        private string _id;
        private string _domainId;
        private string _contactId;
        private string _userName;
        private string _password;
        private string _oldPassword;
        private string _email;
        private string _locale;
        private string _timeZone;
        private string _currentLoginIp;
        private string _requiresNewPassword;
        private string _primaryLocationId;
        private string _brandingDomainUrl;
        private string _createdUserId;
        private string _termsConditionId;
        private string _termsAgreeIp;
        private string _userApiKey;
        private string _userHashKey;

        private string _firstName;
        private string _lastName;
        private string _address;
        private string _city;
        private string _state;
        private string _zip;
        private string _accountNumber;
        private string _dateOfBirth;
        private string _companyName;

        private string _homePhone;
        private string _cellPhone;
        private string _officePhone;
        private string _officeExtPhone;
        /// <summary>
        /// Numeric and bool fields default to 0 and false. Output depends on the record rather than
        /// the value, so a user whose LoginAttempts was never set omits login_attempts, while one
        /// given LoginAttempts = 0 sends 0.
        /// </summary>
        private int _loginAttempts;
        private int _statusId;
        private int _userTypeId;
        private int _currentLogin;
        private int _lastLoginTs;
        private int _createdTs;
        private int _modifiedTs;
        private int _termsAcceptedTs;

        private bool _emailTrxReceipt;

        /// <summary>
        /// Maps a property name to whether that property should be written; a missing key and a key
        /// holding false both mean omit. OrdinalIgnoreCase lets the indexer accept "email" or
        /// "EMAIL" for the entry that the Email setter stores as "Email". The string keys are
        /// repeated by hand in each setter and each ShouldSerialize method, so renaming a property
        /// means changing both strings and the method name together.
        /// </summary>
        readonly Dictionary<string, bool> _shouldSerialize = new Dictionary<string, bool>(StringComparer.OrdinalIgnoreCase);

        #endregion

        #region Methods

        /// <summary>
        /// Forgets every recorded name while keeping all property values. Until another setter or
        /// indexer write runs, each ShouldSerialize method here returns false, and none of the
        /// properties declared in this class are written. Example: after reading a user whose
        /// response held id, username and email, calling Reset and then setting Email makes the
        /// next serialized user contain only the email key.
        /// </summary>
        public override void Reset()
        {
            _shouldSerialize.Clear();
        }

        /// <summary>
        /// Json.NET finds this method by the prefix ShouldSerialize plus the property name Id, and
        /// skips the id key when it returns false. The ContainsKey check makes an unrecorded name
        /// return false instead of throwing. The second lookup lets a false stored through the
        /// indexer suppress a value that was set. Every method below follows the same pattern with
        /// its own key.
        /// </summary>
        public bool ShouldSerializeId()
        {
            return _shouldSerialize.ContainsKey("Id") && _shouldSerialize["Id"];
        }

        public bool ShouldSerializeDomainId()
        {
            return _shouldSerialize.ContainsKey("DomainId") && _shouldSerialize["DomainId"];
        }

        public bool ShouldSerializeContactId()
        {
            return _shouldSerialize.ContainsKey("ContactId") && _shouldSerialize["ContactId"];
        }

        public bool ShouldSerializeUserName()
        {
            return _shouldSerialize.ContainsKey("UserName") && _shouldSerialize["UserName"];
        }

        /// <summary>
        /// Password is written only after its setter runs, so a user read from a response and then
        /// Reset sends no password unless one is assigned again.
        /// </summary>
        public bool ShouldSerializePassword()
        {
            return _shouldSerialize.ContainsKey("Password") && _shouldSerialize["Password"];
        }

        /// <summary>
        /// OldPassword has its own entry apart from Password, so each is included only if it was
        /// itself assigned.
        /// </summary>
        public bool ShouldSerializeOldPassword()
        {
            return _shouldSerialize.ContainsKey("OldPassword") && _shouldSerialize["OldPassword"];
        }

        public bool ShouldSerializeEmail()
        {
            return _shouldSerialize.ContainsKey("Email") && _shouldSerialize["Email"];
        }

        /// <summary>
        /// UserTypeId is an int, so without this check every payload would carry user_type_id 0 for
        /// a user whose type was never set.
        /// </summary>
        public bool ShouldSerializeUserTypeId()
        {
            return _shouldSerialize.ContainsKey("UserTypeId") && _shouldSerialize["UserTypeId"];
        }

        public bool ShouldSerializeLocale()
        {
            return _shouldSerialize.ContainsKey("Locale") && _shouldSerialize["Locale"];
        }

        public bool ShouldSerializeStatusId()
        {
            return _shouldSerialize.ContainsKey("StatusId") && _shouldSerialize["StatusId"];
        }

        public bool ShouldSerializeTimeZone()
        {
            return _shouldSerialize.ContainsKey("TimeZone") && _shouldSerialize["TimeZone"];
        }

        /// <summary>
        /// Counters such as LoginAttempts are included only when assigned, so a fetched value is
        /// not sent back after Reset unless it is set again.
        /// </summary>
        public bool ShouldSerializeLoginAttempts()
        {
            return _shouldSerialize.ContainsKey("LoginAttempts") && _shouldSerialize["LoginAttempts"];
        }

        public bool ShouldSerializeCurrentLoginIp()
        {
            return _shouldSerialize.ContainsKey("CurrentLoginIp") && _shouldSerialize["CurrentLoginIp"];
        }

        public bool ShouldSerializeCurrentLogin()
        {
            return _shouldSerialize.ContainsKey("CurrentLogin") && _shouldSerialize["CurrentLogin"];
        }

        public bool ShouldSerializeLastLoginTs()
        {
            return _shouldSerialize.ContainsKey("LastLoginTs") && _shouldSerialize["LastLoginTs"];
        }

        public bool ShouldSerializeRequiresNewPassword()
        {
            return _shouldSerialize.ContainsKey("RequiresNewPassword") && _shouldSerialize["RequiresNewPassword"];
        }

        public bool ShouldSerializeCreatedTs()
        {
            return _shouldSerialize.ContainsKey("CreatedTs") && _shouldSerialize["CreatedTs"];
        }

        public bool ShouldSerializeModifiedTs()
        {
            return _shouldSerialize.ContainsKey("ModifiedTs") && _shouldSerialize["ModifiedTs"];
        }

        public bool ShouldSerializePrimaryLocationId()
        {
            return _shouldSerialize.ContainsKey("PrimaryLocationId") && _shouldSerialize["PrimaryLocationId"];
        }

        public bool ShouldSerializeBrandingDomainUrl()
        {
            return _shouldSerialize.ContainsKey("BrandingDomainUrl") && _shouldSerialize["BrandingDomainUrl"];
        }

        public bool ShouldSerializeCreatedUserId()
        {
            return _shouldSerialize.ContainsKey("CreatedUserId") && _shouldSerialize["CreatedUserId"];
        }

        public bool ShouldSerializeTermsConditionId()
        {
            return _shouldSerialize.ContainsKey("TermsConditionId") && _shouldSerialize["TermsConditionId"];
        }

        /// <summary>
        /// TermsAcceptedTs, TermsConditionId and TermsAgreeIp each have their own entry; setting
        /// one does not pull the others into the payload.
        /// </summary>
        public bool ShouldSerializeTermsAcceptedTs()
        {
            return _shouldSerialize.ContainsKey("TermsAcceptedTs") && _shouldSerialize["TermsAcceptedTs"];
        }

        public bool ShouldSerializeTermsAgreeIp()
        {
            return _shouldSerialize.ContainsKey("TermsAgreeIp") && _shouldSerialize["TermsAgreeIp"];
        }

        /// <summary>
        /// CurrentDateTime defaults to DateTime.MinValue; it is sent only once it has been
        /// assigned, and assignment by deserialization counts.
        /// </summary>
        public bool ShouldSerializeCurrentDateTime()
        {
            return _shouldSerialize.ContainsKey("CurrentDateTime") && _shouldSerialize["CurrentDateTime"];
        }

        /// <summary>
        /// Controls the nested ui_prefs object as a whole. Changing a property of an already
        /// assigned UiPrefsEntity records nothing here, because only this class's UiPrefs setter
        /// writes the UiPrefs entry.
        /// </summary>
        public bool ShouldSerializeUiPrefs()
        {
            return _shouldSerialize.ContainsKey("UiPrefs") && _shouldSerialize["UiPrefs"];
        }

        /// <summary>
        /// UserApiKey and UserHashKey have separate entries, so one can be sent without the other.
        /// </summary>
        public bool ShouldSerializeUserApiKey()
        {
            return _shouldSerialize.ContainsKey("UserApiKey") && _shouldSerialize["UserApiKey"];
        }

        public bool ShouldSerializeUserHashKey()
        {
            return _shouldSerialize.ContainsKey("UserHashKey") && _shouldSerialize["UserHashKey"];
        }

        public bool ShouldSerializeFirstName()
        {
            return _shouldSerialize.ContainsKey("FirstName") && _shouldSerialize["FirstName"];
        }

        public bool ShouldSerializeLastName()
        {
            return _shouldSerialize.ContainsKey("LastName") && _shouldSerialize["LastName"];
        }

        public bool ShouldSerializeAddress()
        {
            return _shouldSerialize.ContainsKey("Address") && _shouldSerialize["Address"];
        }

        public bool ShouldSerializeCity()
        {
            return _shouldSerialize.ContainsKey("City") && _shouldSerialize["City"];
        }

        public bool ShouldSerializeState()
        {
            return _shouldSerialize.ContainsKey("State") && _shouldSerialize["State"];
        }

        /// <summary>
        /// The method name and key use the property name ZipCode, not the field _zip or the JSON
        /// key zip, because Json.NET matches ShouldSerialize methods by property name.
        /// </summary>
        public bool ShouldSerializeZipCode()
        {
            return _shouldSerialize.ContainsKey("ZipCode") && _shouldSerialize["ZipCode"];
        }

        public bool ShouldSerializeAccountNumber()
        {
            return _shouldSerialize.ContainsKey("AccountNumber") && _shouldSerialize["AccountNumber"];
        }

        public bool ShouldSerializeDateOfBirth()
        {
            return _shouldSerialize.ContainsKey("DateOfBirth") && _shouldSerialize["DateOfBirth"];
        }

        /// <summary>
        /// EmailTrxReceipt is a bool; an unrecorded value is omitted rather than sent as false.
        /// </summary>
        public bool ShouldSerializeEmailTrxReceipt()
        {
            return _shouldSerialize.ContainsKey("EmailTrxReceipt") && _shouldSerialize["EmailTrxReceipt"];
        }

        public bool ShouldSerializeCompanyName()
        {
            return _shouldSerialize.ContainsKey("CompanyName") && _shouldSerialize["CompanyName"];
        }

        /// <summary>
        /// The four phone properties are tracked independently, so updating only CellPhone after
        /// Reset writes cell_phone alone.
        /// </summary>
        public bool ShouldSerializeHomePhone()
        {
            return _shouldSerialize.ContainsKey("HomePhone") && _shouldSerialize["HomePhone"];
        }

        public bool ShouldSerializeCellPhone()
        {
            return _shouldSerialize.ContainsKey("CellPhone") && _shouldSerialize["CellPhone"];
        }

        public bool ShouldSerializeOfficePhone()
        {
            return _shouldSerialize.ContainsKey("OfficePhone") && _shouldSerialize["OfficePhone"];
        }

        public bool ShouldSerializeOfficeExtPhone()
        {
            return _shouldSerialize.ContainsKey("OfficeExtPhone") && _shouldSerialize["OfficeExtPhone"];
        }

        public bool ShouldSerializeLinks()
        {
            return _shouldSerialize.ContainsKey("Links") && _shouldSerialize["Links"];
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the id.
        /// </summary>
        [JsonProperty("id")]
        public string Id
        {
            get { return _id; }
            // Assigning any value, including null or the value already held, marks Id for output.
            // Example: user.Id = "abc" stores Id as true, so ShouldSerializeId returns true and id
            // is written; after Reset the value stays "abc" but id is no longer written. Every
            // setter below follows this pattern with its own key.
            set
            {
                _shouldSerialize["Id"] = true;
                _id = value;
            }
        }

        /// <summary>
        /// Gets or sets the domain id.
        /// </summary>
        [JsonProperty("domain_id")]
        public string DomainId
        {
            get { return _domainId; }
            set
            {
                _shouldSerialize["DomainId"] = true;
                _domainId = value;
            }
        }

        /// <summary>
        /// Gets or sets the contact id.
        /// </summary>
        [JsonProperty("ContactId")]
        public string ContactId
        {
            // Unlike the snake_case keys around it, this property is read and written under the
            // JSON key ContactId, exactly as spelled.
            get { return _contactId; }
            set
            {
                _shouldSerialize["ContactId"] = true;
                _contactId = value;
            }
        }

        /// <summary>
        /// Gets or sets the user name.
        /// </summary>
        [JsonProperty("username")]
        public string UserName
        {
            get { return _userName; }
            set
            {
                _shouldSerialize["UserName"] = true;
                _userName = value;
            }
        }

        /// <summary>
        /// Gets or sets the password.
        /// </summary>
        [JsonProperty("password")]
        public string Password
        {
            get { return _password; }
            set
            {
                // Json.NET calls this setter when a response contains a password key, which marks
                // Password for the next serialization unless Reset runs first.
                _shouldSerialize["Password"] = true;
                _password = value;
            }
        }

        /// <summary>
        /// Gets or sets the old password.
        /// </summary>
        [JsonProperty("old_password")]
        public string OldPassword
        {
            get { return _oldPassword; }
            set
            {
                _shouldSerialize["OldPassword"] = true;
                _oldPassword = value;
            }
        }

        /// <summary>
        /// Gets or sets the email.
        /// </summary>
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

        /// <summary>
        /// Gets or sets the user type id.
        /// </summary>
        [JsonProperty("user_type_id")]
        public int UserTypeId
        {
            get { return _userTypeId; }
            set
            {
                _shouldSerialize["UserTypeId"] = true;
                _userTypeId = value;
            }
        }

        /// <summary>
        /// Gets or sets the locale.
        /// </summary>
        [JsonProperty("locale")]
        public string Locale
        {
            get { return _locale; }
            set
            {
                _shouldSerialize["Locale"] = true;
                _locale = value;
            }
        }

        /// <summary>
        /// Gets or sets the status id.
        /// </summary>
        [JsonProperty("status_id")]
        public int StatusId
        {
            get { return _statusId; }
            set
            {
                // StatusId = 0 is recorded like any other value, so an explicit zero is sent; only
                // an unassigned status is omitted.
                _shouldSerialize["StatusId"] = true;
                _statusId = value;
            }
        }

        /// <summary>
        /// Gets or sets the time zone.
        /// </summary>
        [JsonProperty("tz")]
        public string TimeZone
        {
            // Travels as the JSON key tz, while the record key stays TimeZone.
            get { return _timeZone; }
            set
            {
                _shouldSerialize["TimeZone"] = true;
                _timeZone = value;
            }
        }

        /// <summary>
        /// Gets or sets the login attempts.
        /// </summary>
        [JsonProperty("login_attempts")]
        public int LoginAttempts
        {
            get { return _loginAttempts; }
            set
            {
                _shouldSerialize["LoginAttempts"] = true;
                _loginAttempts = value;
            }
        }

        /// <summary>
        /// Gets or sets the current login ip.
        /// </summary>
        [JsonProperty("current_login_ip")]
        public string CurrentLoginIp
        {
            get { return _currentLoginIp; }
            set
            {
                _shouldSerialize["CurrentLoginIp"] = true;
                _currentLoginIp = value;
            }
        }

        /// <summary>
        /// Gets or sets the current login time stamp.
        /// </summary>
        [JsonProperty("current_login")]
        public int CurrentLogin
        {
            get { return _currentLogin; }
            set
            {
                _shouldSerialize["CurrentLogin"] = true;
                _currentLogin = value;
            }
        }

        /// <summary>
        /// Gets or sets the last login time stamp.
        /// </summary>
        [JsonProperty("last_login_ts")]
        public int LastLoginTs
        {
            // The time stamp properties here and around are plain ints. IntExtensions.ToDateTime
            // reads an int as seconds since 1970 UTC and returns local time, and
            // DateTimeExtensions.ToIntTimespan does the reverse.
            get { return _lastLoginTs; }
            set
            {
                _shouldSerialize["LastLoginTs"] = true;
                _lastLoginTs = value;
            }
        }

        /// <summary>
        /// Gets or sets the requires new password.
        /// </summary>
        [JsonProperty("requires_new_password")]
        public string RequiresNewPassword
        {
            get { return _requiresNewPassword; }
            set
            {
                _shouldSerialize["RequiresNewPassword"] = true;
                _requiresNewPassword = value;
            }
        }

        /// <summary>
        /// Gets or sets the created time stamp.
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

        /// <summary>
        /// Gets or sets the modified time stamp.
        /// </summary>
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
        /// Gets or sets the primary location id.
        /// </summary>
        [JsonProperty("primary_location_id")]
        public string PrimaryLocationId
        {
            get { return _primaryLocationId; }
            set
            {
                _shouldSerialize["PrimaryLocationId"] = true;
                _primaryLocationId = value;
            }
        }

        /// <summary>
        /// Gets or sets the branding domain URL.
        /// </summary>
        [JsonProperty("branding_domain_url")]
        public string BrandingDomainUrl
        {
            get { return _brandingDomainUrl; }
            set
            {
                _shouldSerialize["BrandingDomainUrl"] = true;
                _brandingDomainUrl = value;
            }
        }

        /// <summary>
        /// Gets or sets the created user id.
        /// </summary>
        [JsonProperty("created_user_id")]
        public string CreatedUserId
        {
            get { return _createdUserId; }
            set
            {
                _shouldSerialize["CreatedUserId"] = true;
                _createdUserId = value;
            }
        }

        /// <summary>
        /// Gets or sets the terms condition id.
        /// </summary>
        [JsonProperty("terms_condition_id")]
        public string TermsConditionId
        {
            get { return _termsConditionId; }
            set
            {
                _shouldSerialize["TermsConditionId"] = true;
                _termsConditionId = value;
            }
        }

        /// <summary>
        /// Gets or sets the terms accepted time stamp.
        /// </summary>
        [JsonProperty("terms_accepted_ts")]
        public int TermsAcceptedTs
        {
            get { return _termsAcceptedTs; }
            set
            {
                _shouldSerialize["TermsAcceptedTs"] = true;
                _termsAcceptedTs = value;
            }
        }

        /// <summary>
        /// Gets or sets the terms agree ip.
        /// </summary>
        [JsonProperty("terms_agree_ip")]
        public string TermsAgreeIp
        {
            get { return _termsAgreeIp; }
            set
            {
                _shouldSerialize["TermsAgreeIp"] = true;
                _termsAgreeIp = value;
            }
        }

        /// <summary>
        /// Gets or sets the current date time.
        /// </summary>
        [JsonProperty("current_date_time")]
        public DateTime CurrentDateTime
        {
            // Unlike the int time stamps, this is a DateTime, so its JSON text follows the
            // serializer's date handling.
            get { return _currentDateTime; }
            set
            {
                _shouldSerialize["CurrentDateTime"] = true;
                _currentDateTime = value;
            }
        }

        /// <summary>
        /// Gets or sets the UiPrefs.
        /// </summary>
        [JsonProperty("ui_prefs")]
        public UiPrefsEntity UiPrefs
        {
            get { return _uiPrefs; }
            set
            {
                _shouldSerialize["UiPrefs"] = true;
                _uiPrefs = value;
            }
        }


        /// <summary>
        /// Gets or sets theUser Api Key.
        /// </summary>
        [JsonProperty("user_api_key")]
        public string UserApiKey
        {
            get { return _userApiKey; }
            set
            {
                _shouldSerialize["UserApiKey"] = true;
                _userApiKey = value;
            }
        }


        /// <summary>
        /// Gets or sets theUser Hash Key.
        /// </summary>
        [JsonProperty("user_hash_key")]
        public string UserHashKey
        {
            get { return _userHashKey; }
            set
            {
                // Deserializing a response that returns user_hash_key records it here, so the key
                // is sent back on the next serialization of this object unless Reset runs.
                _shouldSerialize["UserHashKey"] = true;
                _userHashKey = value;
            }
        }



        /// <summary>
        /// Gets or sets the first name.
        /// </summary>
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

        /// <summary>
        /// Gets or sets the last name.
        /// </summary>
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

        /// <summary>
        /// Gets or sets the address.
        /// </summary>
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

        /// <summary>
        /// Gets or sets the city.
        /// </summary>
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

        /// <summary>
        /// Gets or sets the state.
        /// </summary>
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

        /// <summary>
        /// Gets or sets the zip code.
        /// </summary>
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

        /// <summary>
        /// Gets or sets the account number.
        /// </summary>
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

        /// <summary>
        /// Gets or sets the date of birth.
        /// </summary>
        [JsonProperty("date_of_birth")]
        public string DateOfBirth
        {
            // Kept as a string, so the text goes out exactly as assigned, with no date conversion.
            get { return _dateOfBirth; }
            set
            {
                _shouldSerialize["DateOfBirth"] = true;
                _dateOfBirth = value;
            }
        }

        /// <summary>
        /// Gets or sets the Email TrxReceipt.
        /// </summary>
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
        /// Gets or sets the company name.
        /// </summary>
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

        /// <summary>
        /// Gets or sets the home phone number.
        /// </summary>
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

        /// <summary>
        /// Gets or sets the cell phone number.
        /// </summary>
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

        /// <summary>
        /// Gets or sets the office phone number.
        /// </summary>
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

        /// <summary>
        /// Gets or sets the office extension phone number.
        /// </summary>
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
        /// Gets or sets the link object.
        /// </summary>
        [JsonProperty("_links")]
        public LinksEntity Links
        {
            get { return _links; }
            set
            {
                // Assigning Links, including by deserializing a response with _links, makes the
                // next serialization echo it back unless Reset runs or the indexer sets Links to
                // false.
                _shouldSerialize["Links"] = true;
                _links = value;
            }
        }

        /// <summary>
        /// Reads or overrides a single serialization entry by property name, ignoring case. Setting
        /// false excludes a property that was assigned. Setting true includes one that never was,
        /// sending its current value, such as 0 for an unassigned int. JsonIgnore keeps the indexer
        /// itself out of the JSON.
        /// </summary>
        [JsonIgnore]
        public bool this[string propertyName]
        {
            // Reading a name with no entry, such as any name right after Reset, throws
            // KeyNotFoundException, whereas the ShouldSerialize methods return false in that case.
            get { return _shouldSerialize[propertyName]; }
            // A name with no matching ShouldSerialize method, such as a misspelling, is stored but
            // has no effect on output.
            set { _shouldSerialize[propertyName] = value; }
        }

        #endregion
    }
}

/*
 * Defines data classes that map a transaction request to and from XML: merchant credentials, a
 * base transaction record, person, name, address and company details, and level 2 and level 3
 * detail with a list of line items. Each class keeps its data in public double-underscore fields,
 * which are what XmlSerializer reads and writes. The same-named public properties are marked
 * XmlIgnore and serve as the code-facing accessors that raise PropertyChanged. Value fields such
 * as amounts are paired with a bool ...Specified field that XmlSerializer checks before writing
 * the element; constructors set these flags true, and each setter sets its flag true again.
 * Properties holding child objects create an empty instance on first read, so nested values can be
 * filled without null checks, but that read also makes the child non-null and therefore
 * serialized.
 */
namespace Sage.Exchange {
    /// <summary>
    /// Holds the MerchantID and MerchantKey values as two qualified string elements. Because
    /// IsNullable is false, a null value is left out of the output instead of being written as a
    /// nil element.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlType(TypeName="MerchantType")]
    public class MerchantType : System.ComponentModel.INotifyPropertyChanged {
        
        /// <summary>
        /// This is the member XmlSerializer actually writes and reads, not the property below.
        /// Assigning the field directly changes the XML but raises no PropertyChanged, and
        /// deserialization fills it the same silent way.
        /// </summary>
        [System.Xml.Serialization.XmlElement(ElementName="MerchantID", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __MerchantID;
        
        [System.Xml.Serialization.XmlElement(ElementName="MerchantKey", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __MerchantKey;
        
        /// <summary>
        /// XmlIgnore keeps the value from being written a second time under the property. The
        /// setter raises PropertyChanged on every assignment, even when the new value equals the
        /// old one.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public string MerchantID {
            get {
                return this.__MerchantID;
            }
            set {
                this.__MerchantID = value;
                RaisePropertyChanged("MerchantID");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public string MerchantKey {
            get {
                return this.__MerchantKey;
            }
            set {
                this.__MerchantKey = value;
                RaisePropertyChanged("MerchantKey");
            }
        }
        
        /// <summary>
        /// The field: target puts NonSerialized on the event's generated delegate field. Binary
        /// serialization through Serializable therefore skips the subscribers instead of trying to
        /// serialize them along with the data.
        /// </summary>
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        /// <summary>
        /// Invokes the handlers with this instance as sender, but only when at least one is
        /// subscribed, because invoking a null event field would throw NullReferenceException.
        /// </summary>
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Carries the core transaction values. Strings left null are omitted on serialization, while
    /// the three value members Amount, CustomerType and TenderType rely on their Specified flags
    /// instead, and those flags start out true.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlType(TypeName="TransactionBaseType")]
    public class TransactionBaseType : System.ComponentModel.INotifyPropertyChanged {
        
        /// <summary>
        /// Every string field in this class uses the same mapping: a qualified element, omitted
        /// when null, and written as an empty element when set to the empty string.
        /// </summary>
        [System.Xml.Serialization.XmlElement(ElementName="TransactionID", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __TransactionID;
        
        [System.Xml.Serialization.XmlElement(ElementName="TransactionType", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __TransactionType;
        
        [System.Xml.Serialization.XmlElement(ElementName="Reference1", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __Reference1;
        
        [System.Xml.Serialization.XmlElement(ElementName="Reference2", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __Reference2;
        
        /// <summary>
        /// Written as xs:double. If Amount is never assigned it still serializes as 0, because the
        /// constructor has already set __AmountSpecified.
        /// </summary>
        [System.Xml.Serialization.XmlElement(ElementName="Amount", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="double")]
        public double __Amount;
        
        /// <summary>
        /// XmlSerializer pairs this bool with __Amount by name, the member name plus Specified, and
        /// writes the Amount element only while the flag is true. XmlIgnore keeps the flag itself
        /// out of the XML.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public bool __AmountSpecified;
        
        [System.Xml.Serialization.XmlElement(ElementName="AuthCode", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __AuthCode;
        
        [System.Xml.Serialization.XmlElement(ElementName="VANReference", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __VANReference;
        
        /// <summary>
        /// No DataType is given here, so the element text comes from the CustomerType type's own
        /// XML mapping.
        /// </summary>
        [System.Xml.Serialization.XmlElement(ElementName="CustomerType", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.CustomerType __CustomerType;
        
        /// <summary>
        /// Controls whether __CustomerType is emitted, the same way __AmountSpecified controls
        /// __Amount.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public bool __CustomerTypeSpecified;
        
        [System.Xml.Serialization.XmlElement(ElementName="TenderType", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.TransactionTenderType __TenderType;
        
        [System.Xml.Serialization.XmlIgnore()]
        public bool __TenderTypeSpecified;
        
        [System.Xml.Serialization.XmlIgnore()]
        public string TransactionID {
            get {
                return this.__TransactionID;
            }
            set {
                this.__TransactionID = value;
                RaisePropertyChanged("TransactionID");
            }
        }
        
        /// <summary>
        /// TransactionType is free text here; nothing in this class limits it to particular values.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public string TransactionType {
            get {
                return this.__TransactionType;
            }
            set {
                this.__TransactionType = value;
                RaisePropertyChanged("TransactionType");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public string Reference1 {
            get {
                return this.__Reference1;
            }
            set {
                this.__Reference1 = value;
                RaisePropertyChanged("Reference1");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public string Reference2 {
            get {
                return this.__Reference2;
            }
            set {
                this.__Reference2 = value;
                RaisePropertyChanged("Reference2");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public double Amount {
            get {
                return this.__Amount;
            }
            set {
                this.__Amount = value;
                // Setting the flag means an explicit assignment is always emitted. To omit Amount,
                // set __AmountSpecified to false after the last assignment, because any later set
                // turns it back on.
                this.__AmountSpecified = true;
                RaisePropertyChanged("Amount");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public string AuthCode {
            get {
                return this.__AuthCode;
            }
            set {
                this.__AuthCode = value;
                RaisePropertyChanged("AuthCode");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public string VANReference {
            get {
                return this.__VANReference;
            }
            set {
                this.__VANReference = value;
                RaisePropertyChanged("VANReference");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.CustomerType CustomerType {
            get {
                return this.__CustomerType;
            }
            set {
                this.__CustomerType = value;
                // Re-enables emission of the element on every assignment, exactly as the Amount
                // setter does.
                this.__CustomerTypeSpecified = true;
                RaisePropertyChanged("CustomerType");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.TransactionTenderType TenderType {
            get {
                return this.__TenderType;
            }
            set {
                this.__TenderType = value;
                // Same rule as Amount: clearing __TenderTypeSpecified only sticks if TenderType is
                // not assigned afterwards.
                this.__TenderTypeSpecified = true;
                RaisePropertyChanged("TenderType");
            }
        }
        
        /// <summary>
        /// Worked case: a new instance with only TransactionID set serializes TransactionID, Amount
        /// as 0, and CustomerType and TenderType at their default values, while the six null
        /// strings are omitted. XmlSerializer also runs this constructor before filling fields, so
        /// the flags are true before deserialization assigns anything.
        /// </summary>
        public TransactionBaseType() {
            this.__AmountSpecified = true;
            this.__CustomerTypeSpecified = true;
            this.__TenderTypeSpecified = true;
        }
        
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Groups a name, an address and a company as nested elements. Its property setters raise no
    /// PropertyChanged, so replacing a whole child object is not reported, while edits inside a
    /// child are reported through that child's own event.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlType(TypeName="PersonType")]
    public class PersonType : System.ComponentModel.INotifyPropertyChanged {
        
        /// <summary>
        /// The Type in the attribute matches the declared field type, so NameType instances map to
        /// the Name element. A null field is left out of the output.
        /// </summary>
        [System.Xml.Serialization.XmlElement(Type=typeof(Sage.Exchange.NameType), ElementName="Name", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.NameType __Name;
        
        [System.Xml.Serialization.XmlElement(Type=typeof(Sage.Exchange.AddressType), ElementName="Address", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.AddressType __Address;
        
        [System.Xml.Serialization.XmlElement(Type=typeof(Sage.Exchange.CompanyType), ElementName="Company", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.CompanyType __Company;
        
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.NameType Name {
            // Creates an empty NameType on first read, so person.Name.FirstName can be assigned
            // without a null check. The new object then serializes as a Name element even if
            // nothing in it is set. Assigning null here makes the next read create a fresh
            // instance.
            get {
                if ((this.__Name == null)) {
                    this.__Name = new Sage.Exchange.NameType();
                }
                return this.__Name;
            }
            set {
                this.__Name = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.AddressType Address {
            // Uses the same lazy creation as Name, so merely reading Address is enough to make an
            // empty Address element appear in the output.
            get {
                if ((this.__Address == null)) {
                    this.__Address = new Sage.Exchange.AddressType();
                }
                return this.__Address;
            }
            set {
                this.__Address = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.CompanyType Company {
            // Lazily created like Name and Address. Reading Company yields an empty Company
            // element, and through CompanyType's own lazy Address that can nest a further empty
            // address.
            get {
                if ((this.__Company == null)) {
                    this.__Company = new Sage.Exchange.CompanyType();
                }
                return this.__Company;
            }
            set {
                this.__Company = value;
            }
        }
        
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Holds first name, the MI element and last name as three optional qualified strings. Each
    /// null field is simply omitted.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlType(TypeName="NameType")]
    public class NameType : System.ComponentModel.INotifyPropertyChanged {
        
        [System.Xml.Serialization.XmlElement(ElementName="FirstName", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __FirstName;
        
        [System.Xml.Serialization.XmlElement(ElementName="MI", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __MI;
        
        [System.Xml.Serialization.XmlElement(ElementName="LastName", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __LastName;
        
        [System.Xml.Serialization.XmlIgnore()]
        public string FirstName {
            get {
                return this.__FirstName;
            }
            set {
                this.__FirstName = value;
                RaisePropertyChanged("FirstName");
            }
        }
        
        /// <summary>
        /// MI is a plain string with no length or format check, so any assigned text is serialized
        /// unchanged.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public string MI {
            get {
                return this.__MI;
            }
            set {
                this.__MI = value;
                RaisePropertyChanged("MI");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public string LastName {
            get {
                return this.__LastName;
            }
            set {
                this.__LastName = value;
                RaisePropertyChanged("LastName");
            }
        }
        
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Nine optional address and contact strings, used both directly under a person and inside a
    /// company. No format is enforced on any of them; ZipCode and Telephone, for example, accept
    /// any text.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlType(TypeName="AddressType")]
    public class AddressType : System.ComponentModel.INotifyPropertyChanged {
        
        [System.Xml.Serialization.XmlElement(ElementName="AddressLine1", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __AddressLine1;
        
        [System.Xml.Serialization.XmlElement(ElementName="AddressLine2", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __AddressLine2;
        
        [System.Xml.Serialization.XmlElement(ElementName="City", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __City;
        
        [System.Xml.Serialization.XmlElement(ElementName="State", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __State;
        
        /// <summary>
        /// Because ZipCode is kept as a string rather than a number, a value such as 02134 keeps
        /// its leading zero through serialization.
        /// </summary>
        [System.Xml.Serialization.XmlElement(ElementName="ZipCode", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __ZipCode;
        
        [System.Xml.Serialization.XmlElement(ElementName="Country", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __Country;
        
        [System.Xml.Serialization.XmlElement(ElementName="EmailAddress", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __EmailAddress;
        
        [System.Xml.Serialization.XmlElement(ElementName="Telephone", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __Telephone;
        
        [System.Xml.Serialization.XmlElement(ElementName="Fax", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __Fax;
        
        /// <summary>
        /// Each setter raises PropertyChanged with the property's own name as a literal string, and
        /// bindings match on that string. Renaming a property without updating its string silently
        /// breaks those notifications.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public string AddressLine1 {
            get {
                return this.__AddressLine1;
            }
            set {
                this.__AddressLine1 = value;
                RaisePropertyChanged("AddressLine1");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public string AddressLine2 {
            get {
                return this.__AddressLine2;
            }
            set {
                this.__AddressLine2 = value;
                RaisePropertyChanged("AddressLine2");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public string City {
            get {
                return this.__City;
            }
            set {
                this.__City = value;
                RaisePropertyChanged("City");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public string State {
            get {
                return this.__State;
            }
            set {
                this.__State = value;
                RaisePropertyChanged("State");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public string ZipCode {
            get {
                return this.__ZipCode;
            }
            set {
                this.__ZipCode = value;
                RaisePropertyChanged("ZipCode");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public string Country {
            get {
                return this.__Country;
            }
            set {
                this.__Country = value;
                RaisePropertyChanged("Country");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public string EmailAddress {
            get {
                return this.__EmailAddress;
            }
            set {
                this.__EmailAddress = value;
                RaisePropertyChanged("EmailAddress");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public string Telephone {
            get {
                return this.__Telephone;
            }
            set {
                this.__Telephone = value;
                RaisePropertyChanged("Telephone");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public string Fax {
            get {
                return this.__Fax;
            }
            set {
                this.__Fax = value;
                RaisePropertyChanged("Fax");
            }
        }
        
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Pairs a company name with its own AddressType, kept separate from any address on the
    /// enclosing person.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlType(TypeName="CompanyType")]
    public class CompanyType : System.ComponentModel.INotifyPropertyChanged {
        
        [System.Xml.Serialization.XmlElement(ElementName="Name", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __Name;
        
        [System.Xml.Serialization.XmlElement(Type=typeof(Sage.Exchange.AddressType), ElementName="Address", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.AddressType __Address;
        
        [System.Xml.Serialization.XmlIgnore()]
        public string Name {
            get {
                return this.__Name;
            }
            set {
                this.__Name = value;
                RaisePropertyChanged("Name");
            }
        }
        
        /// <summary>
        /// Lazily created like the person's Address. The setter reports no change, so replacing the
        /// address is not announced through PropertyChanged.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.AddressType Address {
            get {
                if ((this.__Address == null)) {
                    this.__Address = new Sage.Exchange.AddressType();
                }
                return this.__Address;
            }
            set {
                this.__Address = value;
            }
        }
        
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Adds a customer number and a tax amount. TaxAmount follows the same Specified pattern as
    /// Amount, so it is emitted as 0 unless __TaxAmountSpecified is cleared.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlType(TypeName="Level2Type")]
    public class Level2Type : System.ComponentModel.INotifyPropertyChanged {
        
        [System.Xml.Serialization.XmlElement(ElementName="CustomerNumber", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __CustomerNumber;
        
        [System.Xml.Serialization.XmlElement(ElementName="TaxAmount", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="double")]
        public double __TaxAmount;
        
        /// <summary>
        /// Paired with __TaxAmount by name; while it is false, the TaxAmount element is not
        /// written.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public bool __TaxAmountSpecified;
        
        [System.Xml.Serialization.XmlIgnore()]
        public string CustomerNumber {
            get {
                return this.__CustomerNumber;
            }
            set {
                this.__CustomerNumber = value;
                RaisePropertyChanged("CustomerNumber");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public double TaxAmount {
            get {
                return this.__TaxAmount;
            }
            set {
                this.__TaxAmount = value;
                this.__TaxAmountSpecified = true;
                RaisePropertyChanged("TaxAmount");
            }
        }
        
        /// <summary>
        /// Because the flag starts true, the default tax of 0 is always sent. For example, a new
        /// instance with only CustomerNumber set to "C1" serializes both CustomerNumber and
        /// TaxAmount 0.
        /// </summary>
        public Level2Type() {
            this.__TaxAmountSpecified = true;
        }
        
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Extends level 2 data with shipping, destination, discount, duty, national tax and VAT
    /// values, plus a list of line items. It contains a Level2 element rather than inheriting from
    /// Level2Type, so the level 2 values sit one element deeper.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlType(TypeName="Level3Type")]
    public class Level3Type : System.ComponentModel.INotifyPropertyChanged {
        
        /// <summary>
        /// The nested Level2 element; it is left out while the field is null.
        /// </summary>
        [System.Xml.Serialization.XmlElement(Type=typeof(Sage.Exchange.Level2Type), ElementName="Level2", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.Level2Type __Level2;
        
        [System.Xml.Serialization.XmlElement(ElementName="ShippingAmount", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="double")]
        public double __ShippingAmount;
        
        /// <summary>
        /// This flag and the five like it below each gate one double element, using the same
        /// name-plus-Specified rule as in TransactionBaseType.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public bool __ShippingAmountSpecified;
        
        [System.Xml.Serialization.XmlElement(ElementName="DestinationZipCode", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __DestinationZipCode;
        
        [System.Xml.Serialization.XmlElement(ElementName="DestinationCountryCode", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __DestinationCountryCode;
        
        [System.Xml.Serialization.XmlElement(ElementName="VATNumber", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __VATNumber;
        
        [System.Xml.Serialization.XmlElement(ElementName="DiscountAmount", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="double")]
        public double __DiscountAmount;
        
        [System.Xml.Serialization.XmlIgnore()]
        public bool __DiscountAmountSpecified;
        
        [System.Xml.Serialization.XmlElement(ElementName="DutyAmount", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="double")]
        public double __DutyAmount;
        
        [System.Xml.Serialization.XmlIgnore()]
        public bool __DutyAmountSpecified;
        
        [System.Xml.Serialization.XmlElement(ElementName="NationalTaxAmount", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="double")]
        public double __NationalTaxAmount;
        
        [System.Xml.Serialization.XmlIgnore()]
        public bool __NationalTaxAmountSpecified;
        
        [System.Xml.Serialization.XmlElement(ElementName="VATInvoiceNumber", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __VATInvoiceNumber;
        
        [System.Xml.Serialization.XmlElement(ElementName="VATTaxAmount", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="double")]
        public double __VATTaxAmount;
        
        [System.Xml.Serialization.XmlIgnore()]
        public bool __VATTaxAmountSpecified;
        
        /// <summary>
        /// The rate is written as a raw double with no scaling, so the value in the XML is exactly
        /// what was assigned.
        /// </summary>
        [System.Xml.Serialization.XmlElement(ElementName="VATTaxRate", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="double")]
        public double __VATTaxRate;
        
        [System.Xml.Serialization.XmlIgnore()]
        public bool __VATTaxRateSpecified;
        
        /// <summary>
        /// A single LineItems wrapper element; its child elements come from
        /// ArrayOfLevel3LineItemType's own list field.
        /// </summary>
        [System.Xml.Serialization.XmlElement(Type=typeof(Sage.Exchange.ArrayOfLevel3LineItemType), ElementName="LineItems", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.ArrayOfLevel3LineItemType __LineItems;
        
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.Level2Type Level2 {
            // Creating Level2 on first read lets level3.Level2.TaxAmount be set directly. But a
            // new Level2Type starts with its TaxAmount flag true, so a mere read adds a Level2
            // element carrying TaxAmount 0.
            get {
                if ((this.__Level2 == null)) {
                    this.__Level2 = new Sage.Exchange.Level2Type();
                }
                return this.__Level2;
            }
            set {
                this.__Level2 = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public double ShippingAmount {
            get {
                return this.__ShippingAmount;
            }
            set {
                this.__ShippingAmount = value;
                this.__ShippingAmountSpecified = true;
                RaisePropertyChanged("ShippingAmount");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public string DestinationZipCode {
            get {
                return this.__DestinationZipCode;
            }
            set {
                this.__DestinationZipCode = value;
                RaisePropertyChanged("DestinationZipCode");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public string DestinationCountryCode {
            get {
                return this.__DestinationCountryCode;
            }
            set {
                this.__DestinationCountryCode = value;
                RaisePropertyChanged("DestinationCountryCode");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public string VATNumber {
            get {
                return this.__VATNumber;
            }
            set {
                this.__VATNumber = value;
                RaisePropertyChanged("VATNumber");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public double DiscountAmount {
            get {
                return this.__DiscountAmount;
            }
            set {
                this.__DiscountAmount = value;
                this.__DiscountAmountSpecified = true;
                RaisePropertyChanged("DiscountAmount");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public double DutyAmount {
            get {
                return this.__DutyAmount;
            }
            set {
                this.__DutyAmount = value;
                this.__DutyAmountSpecified = true;
                RaisePropertyChanged("DutyAmount");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public double NationalTaxAmount {
            get {
                return this.__NationalTaxAmount;
            }
            set {
                this.__NationalTaxAmount = value;
                this.__NationalTaxAmountSpecified = true;
                RaisePropertyChanged("NationalTaxAmount");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public string VATInvoiceNumber {
            get {
                return this.__VATInvoiceNumber;
            }
            set {
                this.__VATInvoiceNumber = value;
                RaisePropertyChanged("VATInvoiceNumber");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public double VATTaxAmount {
            get {
                return this.__VATTaxAmount;
            }
            set {
                this.__VATTaxAmount = value;
                this.__VATTaxAmountSpecified = true;
                RaisePropertyChanged("VATTaxAmount");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public double VATTaxRate {
            get {
                return this.__VATTaxRate;
            }
            set {
                this.__VATTaxRate = value;
                this.__VATTaxRateSpecified = true;
                RaisePropertyChanged("VATTaxRate");
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.ArrayOfLevel3LineItemType LineItems {
            // Creates an empty wrapper on first read, so Add can be called right away. That empty
            // wrapper then serializes as an empty LineItems element.
            get {
                if ((this.__LineItems == null)) {
                    this.__LineItems = new Sage.Exchange.ArrayOfLevel3LineItemType();
                }
                return this.__LineItems;
            }
            set {
                this.__LineItems = value;
            }
        }
        
        /// <summary>
        /// All six double flags start true, so every unset amount or rate goes out as 0. For
        /// example, a new instance with only ShippingAmount set to 5 writes ShippingAmount 5 and
        /// the other five doubles as 0.
        /// </summary>
        public Level3Type() {
            this.__ShippingAmountSpecified = true;
            this.__DiscountAmountSpecified = true;
            this.__DutyAmountSpecified = true;
            this.__NationalTaxAmountSpecified = true;
            this.__VATTaxAmountSpecified = true;
            this.__VATTaxRateSpecified = true;
        }
        
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Wraps a List of Level3LineItemType with list-style members. The class implements no
    /// collection interface, so XmlSerializer serializes it as an ordinary class through its single
    /// list field.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlType(TypeName="ArrayOfLevel3LineItemType")]
    public class ArrayOfLevel3LineItemType : System.ComponentModel.INotifyPropertyChanged {
        
        /// <summary>
        /// With no wrapper attribute, each entry is written as a repeated Level3LineItemType
        /// element directly inside the containing element. IsNullable=true means a null entry is
        /// written as an empty element marked xsi:nil instead of being skipped.
        /// </summary>
        [System.Xml.Serialization.XmlElement(Type=typeof(Sage.Exchange.Level3LineItemType), ElementName="Level3LineItemType", IsNullable=true, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public System.Collections.Generic.List<Level3LineItemType> __Level3LineItemType;
        
        /// <summary>
        /// DispId -4 is the COM DISPID_NEWENUM identifier, which lets COM clients enumerate the
        /// items. The enumerator comes straight from the list, so changing the list during
        /// enumeration makes the next MoveNext throw InvalidOperationException.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(-4)]
        public System.Collections.IEnumerator GetEnumerator() {
            return this.Level3LineItemType.GetEnumerator();
        }
        
        /// <summary>
        /// Goes through the lazy property, so the first Add creates the list; a null argument is
        /// accepted and stored as an entry.
        /// </summary>
        public void Add(Sage.Exchange.Level3LineItemType obj) {
            this.Level3LineItemType.Add(obj);
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.Level3LineItemType this[int index] {
            get {
                return this.Level3LineItemType[index];
            }
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public int Count {
            // Reads through the lazy property, so asking for Count on a fresh instance creates an
            // empty list and returns 0.
            get {
                return this.Level3LineItemType.Count;
            }
        }
        
        /// <summary>
        /// Empties the existing list object rather than replacing it, so any reference already
        /// taken from Level3LineItemType sees the change.
        /// </summary>
        public void Clear() {
            this.Level3LineItemType.Clear();
        }
        
        /// <summary>
        /// Looks the item up by index, which throws for an out-of-range index, then removes it
        /// through List.Remove. That call deletes the first entry equal to the item, which is the
        /// indexed one when no equal entry comes before it.
        /// </summary>
        public Sage.Exchange.Level3LineItemType Remove(int index) {
            Sage.Exchange.Level3LineItemType item = this.Level3LineItemType[index];
            this.Level3LineItemType.Remove(item);
            return item;
        }
        
        /// <summary>
        /// Returns false instead of throwing when obj is not in the list.
        /// </summary>
        public bool Remove(Sage.Exchange.Level3LineItemType obj) {
            return this.Level3LineItemType.Remove(obj);
        }
        
        [System.Xml.Serialization.XmlIgnore()]
        public System.Collections.Generic.List<Level3LineItemType> Level3LineItemType {
            // Hands out the backing list itself, so callers can insert into or sort it directly.
            // Assigning null makes the next read create a new empty list.
            get {
                if ((this.__Level3LineItemType == null)) {
                    this.__Level3LineItemType = new System.Collections.Generic.List<Level3LineItemType>();
                }
                return this.__Level3LineItemType;
            }
            set {
                this.__Level3LineItemType = value;
            }
        }
        
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
}

/*
 * Defines the XML shape of one prenote record and its nested extra data. It is meant to be read
 * and written with XmlSerializer and watched through INotifyPropertyChanged. Each value is exposed
 * twice: a public double-underscore field that carries the XmlElement mapping, and an XmlIgnore
 * property that wraps it. XmlSerializer reads and writes the fields directly, so loading a
 * document fills them without raising PropertyChanged. Code that assigns through a property
 * updates the field, sets any matching Specified flag and raises the event. The constructors seed
 * defaults that decide which elements appear when a fresh object is written.
 */
#pragma warning disable 1591

namespace EmployeePrenote
{
    using System.Xml.Serialization;


    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="Prenote")]
    public class Prenote : object, System.ComponentModel.INotifyPropertyChanged {
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Amount", IsNullable=false, DataType="float")]
        public float __Amount;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public bool __AmountSpecified;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="RecordType", IsNullable=false, DataType="byte")]
        public sbyte __RecordType;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public bool __RecordTypeSpecified;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="RoutingNumber", IsNullable=false, DataType="string")]
        public string __RoutingNumber;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="RoutingCheckDigit", IsNullable=false, DataType="string")]
        public string __RoutingCheckDigit;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="IndividualAcctNumber", IsNullable=false, DataType="string")]
        public string __IndividualAcctNumber;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="IndividualName", IsNullable=false, DataType="string")]
        public string __IndividualName;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="IndividualFirstName", IsNullable=false, DataType="string")]
        public string __IndividualFirstName;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="IndividualMiddleName", IsNullable=false, DataType="string")]
        public string __IndividualMiddleName;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="IndividualLastName", IsNullable=false, DataType="string")]
        public string __IndividualLastName;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="IndividualID", IsNullable=false, DataType="string")]
        public string __IndividualID;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="DataType", IsNullable=false)]
        public PrenoteStatus __DataType;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public bool __DataTypeSpecified;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="RejectedReason", IsNullable=false, DataType="string")]
        public string __RejectedReason;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="EffectiveDate", IsNullable=false, DataType="string")]
        public string __EffectiveDate;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Status", IsNullable=false, DataType="string")]
        public string __Status;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Type=typeof(ExtraneousData), ElementName="ExtraneousData", IsNullable=false)]
        public ExtraneousData __ExtraneousData;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="MasterGUID", IsNullable=false, DataType="string")]
        public string __MasterGUID;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="TransactionGUID", IsNullable=false, DataType="string")]
        public string __TransactionGUID;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="TransactionCenterGUID", IsNullable=false, DataType="string")]
        public string __TransactionCenterGUID;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="TransactionCode", IsNullable=false)]
        public ACHAccountType __TransactionCode;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public bool __TransactionCodeSpecified;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="SocialSecurityNumber", IsNullable=false, DataType="string")]
        public string __SocialSecurityNumber;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Birthdate", IsNullable=false, DataType="string")]
        public string __Birthdate;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="HireDate", IsNullable=false, DataType="string")]
        public string __HireDate;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="TerminationDate", IsNullable=false, DataType="string")]
        public string __TerminationDate;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Department", IsNullable=false, DataType="string")]
        public string __Department;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="EmployeeAddressLine1", IsNullable=false, DataType="string")]
        public string __EmployeeAddressLine1;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="EmployeeAddressLine2", IsNullable=false, DataType="string")]
        public string __EmployeeAddressLine2;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="EmployeeCity", IsNullable=false, DataType="string")]
        public string __EmployeeCity;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="EmployeeState", IsNullable=false, DataType="string")]
        public string __EmployeeState;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="EmployeeZip", IsNullable=false, DataType="string")]
        public string __EmployeeZip;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="CompanyName", IsNullable=false, DataType="string")]
        public string __CompanyName;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="CompanyPhoneNumber", IsNullable=false, DataType="string")]
        public string __CompanyPhoneNumber;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="CompanyEmail", IsNullable=false, DataType="string")]
        public string __CompanyEmail;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="CompanyAddressLine1", IsNullable=false, DataType="string")]
        public string __CompanyAddressLine1;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="CompanyAddressLine2", IsNullable=false, DataType="string")]
        public string __CompanyAddressLine2;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="CompanyCity", IsNullable=false, DataType="string")]
        public string __CompanyCity;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="CompanyState", IsNullable=false, DataType="string")]
        public string __CompanyState;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="CompanyZip", IsNullable=false, DataType="string")]
        public string __CompanyZip;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="CompanyFEIN", IsNullable=false, DataType="string")]
        public string __CompanyFEIN;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="CompanyDDRoutingNumber", IsNullable=false, DataType="string")]
        public string __CompanyDDRoutingNumber;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="CompanyDDAccountNumber", IsNullable=false, DataType="string")]
        public string __CompanyDDAccountNumber;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="CompanyDDAccountType", IsNullable=false)]
        public ACHAccountType __CompanyDDAccountType;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public bool __CompanyDDAccountTypeSpecified;
        

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public System.Single Amount {
            get {
                // The float is returned as stored; because it is single precision, a value such as
                // 12.34 is held as the nearest float, not exactly.
                return this.__Amount;
            }
            set {
                this.__Amount = value;
                // XmlSerializer treats a public bool named after a member plus Specified as the
                // switch for writing that member, so this flag is what lets an assigned Amount
                // reach the XML. Writing __Amount directly skips both this flag and the event.
                this.__AmountSpecified = true;
                // Raised after the field and flag change, so a handler that reads Amount sees the
                // new value.
                this.RaisePropertyChanged("Amount");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public System.SByte RecordType {
            get {
                // RecordType is an sbyte mapped to XSD byte, which is the signed 8-bit type, so
                // the range is -128 to 127; a document holding 200 makes XmlSerializer throw while
                // reading instead of wrapping the value.
                return this.__RecordType;
            }
            set {
                this.__RecordType = value;
                // Same flag rule as Amount; the constructor already sets it true, so a new Prenote
                // writes RecordType as 0 even if it is never assigned.
                this.__RecordTypeSpecified = true;
                this.RaisePropertyChanged("RecordType");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string RoutingNumber {
            get {
                return this.__RoutingNumber;
            }
            set {
                // String members have no Specified flag: because IsNullable is false,
                // XmlSerializer leaves out a null string but writes an empty element for
                // string.Empty, which the constructor assigns here by default.
                this.__RoutingNumber = value;
                this.RaisePropertyChanged("RoutingNumber");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string RoutingCheckDigit {
            get {
                return this.__RoutingCheckDigit;
            }
            set {
                // Stored as its own string with no length or digit check and no link to
                // RoutingNumber; setting one leaves the other unchanged.
                this.__RoutingCheckDigit = value;
                this.RaisePropertyChanged("RoutingCheckDigit");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string IndividualAcctNumber {
            get {
                // The account number is kept as text, so leading zeros such as "00123" are
                // preserved exactly as given.
                return this.__IndividualAcctNumber;
            }
            set {
                this.__IndividualAcctNumber = value;
                this.RaisePropertyChanged("IndividualAcctNumber");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string IndividualName {
            get {
                return this.__IndividualName;
            }
            set {
                // IndividualName is separate from the First, Middle and Last name parts; setting
                // any one of them does not update the others, so callers keep them consistent.
                this.__IndividualName = value;
                this.RaisePropertyChanged("IndividualName");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string IndividualFirstName {
            get {
                return this.__IndividualFirstName;
            }
            set {
                this.__IndividualFirstName = value;
                this.RaisePropertyChanged("IndividualFirstName");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string IndividualMiddleName {
            get {
                return this.__IndividualMiddleName;
            }
            set {
                // Unlike the other name parts, the constructor leaves this null, so a new Prenote
                // writes no IndividualMiddleName element until a value is assigned.
                this.__IndividualMiddleName = value;
                this.RaisePropertyChanged("IndividualMiddleName");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string IndividualLastName {
            get {
                return this.__IndividualLastName;
            }
            set {
                this.__IndividualLastName = value;
                this.RaisePropertyChanged("IndividualLastName");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string IndividualID {
            get {
                return this.__IndividualID;
            }
            set {
                // IndividualID starts empty and is written as an empty element until set; no
                // uniqueness or format rule is applied here.
                this.__IndividualID = value;
                this.RaisePropertyChanged("IndividualID");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public PrenoteStatus DataType {
            get {
                // When the element was absent from the document or never assigned, this returns
                // the enum's default (the value equal to zero), which looks the same as an
                // explicit zero unless __DataTypeSpecified is checked.
                return this.__DataType;
            }
            set {
                this.__DataType = value;
                // The constructor does not preset this flag, so DataType is the only member with a
                // Specified flag that a new Prenote leaves out of XML until this setter runs or a
                // document containing it is loaded.
                this.__DataTypeSpecified = true;
                this.RaisePropertyChanged("DataType");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string RejectedReason {
            get {
                return this.__RejectedReason;
            }
            set {
                // RejectedReason is left null by the constructor, so it is omitted from output
                // until a reason is assigned.
                this.__RejectedReason = value;
                this.RaisePropertyChanged("RejectedReason");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string EffectiveDate {
            get {
                return this.__EffectiveDate;
            }
            set {
                // Dates here are plain strings, not DateTime; the text is stored and written
                // unchanged, so its format is whatever the caller supplies. The same holds for
                // Birthdate, HireDate and TerminationDate.
                this.__EffectiveDate = value;
                this.RaisePropertyChanged("EffectiveDate");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string Status {
            get {
                return this.__Status;
            }
            set {
                // Status is free text held apart from the PrenoteStatus-typed DataType; neither
                // setter updates the other.
                this.__Status = value;
                this.RaisePropertyChanged("Status");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public ExtraneousData ExtraneousData {
            get {
                // Lazy creation means a read never returns null, but it also fills
                // __ExtraneousData. Merely reading the property therefore makes a later
                // serialization write an ExtraneousData element with an empty Name, which would
                // otherwise be left out.
                if (this.__ExtraneousData == null)
                    this.__ExtraneousData = new ExtraneousData();
                return this.__ExtraneousData;
            }
            set {
                // Unlike the other setters, this accepts null and raises no PropertyChanged; after
                // null is assigned, the next read creates a fresh instance, so the earlier
                // contents are not recovered.
                this.__ExtraneousData = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string MasterGUID {
            // GUID values are kept as strings with no parsing or format check, defaulting to
            // empty; the same applies to TransactionGUID and TransactionCenterGUID.
            get { return this.__MasterGUID; }
            set
            {
                this.__MasterGUID = value;
                this.RaisePropertyChanged("MasterGUID");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string TransactionGUID {
            get { return this.__TransactionGUID; }
            set 
            { 
                this.__TransactionGUID = value;
                this.RaisePropertyChanged("TransactionGUID");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string TransactionCenterGUID {
            get { return this.__TransactionCenterGUID; }
            set
            {
                this.__TransactionCenterGUID = value;
                this.RaisePropertyChanged("TransactionCenterGUID");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public ACHAccountType TransactionCode {
            get {
                // Typed as ACHAccountType, the same enum as CompanyDDAccountType; XmlSerializer
                // writes it as the member name, or its XmlEnum name if one is declared, not as a
                // number.
                return this.__TransactionCode;
            }
            set {
                this.__TransactionCode = value;
                // The constructor presets this flag true, so a new object writes TransactionCode
                // holding the enum's default value before any assignment.
                this.__TransactionCodeSpecified = true;
                this.RaisePropertyChanged("TransactionCode");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string SocialSecurityNumber {
            get {
                return this.__SocialSecurityNumber;
            }
            set {
                this.__SocialSecurityNumber = value;
                this.RaisePropertyChanged("SocialSecurityNumber");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string Birthdate {
            get {
                return this.__Birthdate;
            }
            set {
                // No age or date check is applied; Birthdate, HireDate and TerminationDate are
                // independent strings, and nothing compares them.
                this.__Birthdate = value;
                this.RaisePropertyChanged("Birthdate");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string HireDate {
            get {
                return this.__HireDate;
            }
            set {
                this.__HireDate = value;
                this.RaisePropertyChanged("HireDate");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string TerminationDate {
            get {
                return this.__TerminationDate;
            }
            set {
                this.__TerminationDate = value;
                this.RaisePropertyChanged("TerminationDate");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string Department {
            get {
                return this.__Department;
            }
            set {
                // Department is left null by the constructor, so no Department element is written
                // until it is set.
                this.__Department = value;
                this.RaisePropertyChanged("Department");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string EmployeeAddressLine1 {
            get {
                return this.__EmployeeAddressLine1;
            }
            set {
                // Both employee address lines start null while city, state and zip start empty, so
                // a new object writes EmployeeCity, EmployeeState and EmployeeZip but no
                // address-line elements.
                this.__EmployeeAddressLine1 = value;
                this.RaisePropertyChanged("EmployeeAddressLine1");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string EmployeeAddressLine2 {
            get {
                return this.__EmployeeAddressLine2;
            }
            set {
                this.__EmployeeAddressLine2 = value;
                this.RaisePropertyChanged("EmployeeAddressLine2");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string EmployeeCity {
            get {
                return this.__EmployeeCity;
            }
            set {
                this.__EmployeeCity = value;
                this.RaisePropertyChanged("EmployeeCity");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string EmployeeState {
            get {
                return this.__EmployeeState;
            }
            set {
                this.__EmployeeState = value;
                this.RaisePropertyChanged("EmployeeState");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string EmployeeZip {
            get {
                return this.__EmployeeZip;
            }
            set {
                this.__EmployeeZip = value;
                this.RaisePropertyChanged("EmployeeZip");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string CompanyName {
            get {
                return this.__CompanyName;
            }
            set {
                this.__CompanyName = value;
                this.RaisePropertyChanged("CompanyName");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string CompanyPhoneNumber {
            get {
                return this.__CompanyPhoneNumber;
            }
            set {
                // The phone number is stored as text, so any punctuation or spacing given is
                // written as is.
                this.__CompanyPhoneNumber = value;
                this.RaisePropertyChanged("CompanyPhoneNumber");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string CompanyEmail {
            get {
                return this.__CompanyEmail;
            }
            set {
                // CompanyEmail and both company address lines are left null by the constructor and
                // omitted until set, while the other company fields start empty and are written.
                this.__CompanyEmail = value;
                this.RaisePropertyChanged("CompanyEmail");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string CompanyAddressLine1 {
            get {
                return this.__CompanyAddressLine1;
            }
            set {
                this.__CompanyAddressLine1 = value;
                this.RaisePropertyChanged("CompanyAddressLine1");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string CompanyAddressLine2 {
            get {
                return this.__CompanyAddressLine2;
            }
            set {
                this.__CompanyAddressLine2 = value;
                this.RaisePropertyChanged("CompanyAddressLine2");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string CompanyCity {
            get {
                return this.__CompanyCity;
            }
            set {
                this.__CompanyCity = value;
                this.RaisePropertyChanged("CompanyCity");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string CompanyState {
            get {
                return this.__CompanyState;
            }
            set {
                this.__CompanyState = value;
                this.RaisePropertyChanged("CompanyState");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string CompanyZip {
            get {
                return this.__CompanyZip;
            }
            set {
                this.__CompanyZip = value;
                this.RaisePropertyChanged("CompanyZip");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string CompanyFEIN {
            get {
                return this.__CompanyFEIN;
            }
            set {
                // FEIN is held as a string starting empty; no digit count or pattern check happens
                // here.
                this.__CompanyFEIN = value;
                this.RaisePropertyChanged("CompanyFEIN");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string CompanyDDRoutingNumber {
            get {
                return this.__CompanyDDRoutingNumber;
            }
            set {
                // The company direct-deposit routing and account numbers are separate from the
                // individual's RoutingNumber and IndividualAcctNumber; no setter copies values
                // between the two sets.
                this.__CompanyDDRoutingNumber = value;
                this.RaisePropertyChanged("CompanyDDRoutingNumber");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string CompanyDDAccountNumber {
            get {
                return this.__CompanyDDAccountNumber;
            }
            set {
                this.__CompanyDDAccountNumber = value;
                this.RaisePropertyChanged("CompanyDDAccountNumber");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public ACHAccountType CompanyDDAccountType {
            get {
                // Returns the enum default when the element was absent; the preset flag means that
                // default is still written back out on the next serialization.
                return this.__CompanyDDAccountType;
            }
            set {
                this.__CompanyDDAccountType = value;
                // This flag is already true from the constructor, so setting it again here only
                // matters if code has cleared it through the public field.
                this.__CompanyDDAccountTypeSpecified = true;
                this.RaisePropertyChanged("CompanyDDAccountType");
            }
        }
            

        /// <remarks/>
        public Prenote() {
            // XmlSerializer also runs this constructor before filling a deserialized object, so
            // these defaults survive for any element the document leaves out. An absent Status
            // stays empty rather than null, and an absent Amount keeps 0 with its flag still true.
            this.__AmountSpecified = true;
            this.__RecordTypeSpecified = true;
            // String defaults go through the properties, so each one raises PropertyChanged; no
            // handler can be attached yet inside the constructor, so nothing observes these calls.
            this.RoutingNumber = string.Empty;
            this.RoutingCheckDigit = string.Empty;
            this.IndividualAcctNumber = string.Empty;
            this.IndividualName = string.Empty;
            this.IndividualFirstName = string.Empty;
            this.IndividualLastName = string.Empty;
            this.IndividualID = string.Empty;
            this.EffectiveDate = string.Empty;
            this.Status = string.Empty;
            this.MasterGUID = string.Empty;
            this.TransactionGUID = string.Empty;
            this.TransactionCenterGUID = string.Empty;
            // The three enum-flag presets set here and for CompanyDDAccountType make those
            // elements appear in output from the start; DataType is deliberately not among them in
            // the code.
            this.__TransactionCodeSpecified = true;
            this.SocialSecurityNumber = string.Empty;
            this.Birthdate = string.Empty;
            this.HireDate = string.Empty;
            this.TerminationDate = string.Empty;
            this.EmployeeCity = string.Empty;
            this.EmployeeState = string.Empty;
            this.EmployeeZip = string.Empty;
            this.CompanyName = string.Empty;
            this.CompanyPhoneNumber = string.Empty;
            this.CompanyCity = string.Empty;
            this.CompanyState = string.Empty;
            this.CompanyZip = string.Empty;
            this.CompanyFEIN = string.Empty;
            this.CompanyDDRoutingNumber = string.Empty;
            this.CompanyDDAccountNumber = string.Empty;
            this.__CompanyDDAccountTypeSpecified = true;
        }

        /// <summary>
        /// The field target puts NonSerialized on the compiler-generated delegate behind the event,
        /// so runtime serialization driven by Serializable does not try to serialize subscribers;
        /// XmlSerializer does not touch events at all.
        /// </summary>
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        private void RaisePropertyChanged(string propertyName) {
            // The delegate is copied to a local first, so a subscriber removed on another thread
            // between the null check and the call cannot cause a NullReferenceException.
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                // The sender is this Prenote, and the argument carries the property name string
                // that each setter passes, such as "Amount".
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="ExtraneousData")]
    public class ExtraneousData : object, System.ComponentModel.INotifyPropertyChanged {
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Name", IsNullable=false, DataType="string")]
        public string __Name;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string Name {
            get {
                return this.__Name;
            }
            set {
                // Name is the only member of ExtraneousData; like the Prenote strings, it is
                // omitted from XML when null and written as an empty element when string.Empty.
                this.__Name = value;
                this.RaisePropertyChanged("Name");
            }
        }

        /// <remarks/>
        public ExtraneousData() {
            // Starting Name as empty means an instance created by Prenote's lazy getter writes an
            // empty Name element rather than none.
            this.Name = string.Empty;
        }

        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        private void RaisePropertyChanged(string propertyName) {
            // Same copy-then-check pattern as Prenote; each class keeps its own event and helper
            // because they share no base type.
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

}
#pragma warning restore 1591

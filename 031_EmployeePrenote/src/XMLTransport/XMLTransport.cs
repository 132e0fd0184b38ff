/*
 * Defines an XmlSerializer object model for a document of transaction records. A root type holds
 * one XMLTransport element, which holds a second XMLTransport element, which holds a flat list of
 * PRTransaction records. The serializer reads and writes the public double-underscore fields,
 * while the matching XmlIgnore properties are what code uses. Container properties build their
 * child on first read, so callers can walk down to the list without null checks. PRTransaction
 * setters store the value, mark value-typed members as present for the serializer, and raise
 * PropertyChanged.
 */
namespace XMLTransport {
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Xml.Serialization;

    /// <summary>
    /// Outermost type; its only serialized content is the XMLTransport child element.
    /// [Serializable] also lets it go through binary serialization.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(TypeName="XMLTransport")]
    public class XMLTransportClass : INotifyPropertyChanged {
        /// <summary>
        /// With IsNullable=false, a null field writes no element at all. So an instance whose
        /// property was never read serializes as an empty root.
        /// </summary>
        [XmlElementAttribute(Type=typeof(XMLTransportXMLTransport), ElementName="XMLTransport", IsNullable=false)]
        public XMLTransportXMLTransport __XMLTransport;

        /// <summary>
        /// The first read allocates the child and stores it in the field, so later reads return the
        /// same object. Assigning null restores the empty state, and the next read builds a fresh
        /// child.
        /// </summary>
        [XmlIgnoreAttribute()]
        public XMLTransportXMLTransport XMLTransport {
            get {
                if ((this.__XMLTransport == null)) {
                    this.__XMLTransport = new XMLTransportXMLTransport();
                }
                return this.__XMLTransport;
            }
            set {
                this.__XMLTransport = value;
            }
        }

        /// <summary>
        /// The field: target applies the attribute to the compiler-generated delegate field, so
        /// binary serialization skips subscribers. XmlSerializer does not write events.
        /// </summary>
        [field: System.NonSerializedAttribute()]
        public event PropertyChangedEventHandler PropertyChanged;

        private void RaisePropertyChanged(string propertyName) {
            PropertyChangedEventHandler handler = this.PropertyChanged;
            if ((handler != null)) {
                handler(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Middle level, whose only content is a second element also named XMLTransport nested inside
    /// the first.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(TypeName="XMLTransportXMLTransport")]
    public class XMLTransportXMLTransport : INotifyPropertyChanged {
        /// <summary>
        /// The element name repeats the parent's. The declared Type, not the name, tells the
        /// serializer which class to build for it on read.
        /// </summary>
        [XmlElementAttribute(Type=typeof(XMLTransportXMLTransportXMLTransport), ElementName="XMLTransport", IsNullable=false)]
        public XMLTransportXMLTransportXMLTransport __XMLTransport;

        /// <summary>
        /// Reading this from a new middle object yields an empty, usable transaction container. Two
        /// property reads from a new root are enough to reach the list.
        /// </summary>
        [XmlIgnoreAttribute()]
        public XMLTransportXMLTransportXMLTransport XMLTransport {
            get {
                if ((this.__XMLTransport == null)) {
                    this.__XMLTransport = new XMLTransportXMLTransportXMLTransport();
                }
                return this.__XMLTransport;
            }
            set {
                this.__XMLTransport = value;
            }
        }

        [field: System.NonSerializedAttribute()]
        public event PropertyChangedEventHandler PropertyChanged;

        private void RaisePropertyChanged(string propertyName) {
            PropertyChangedEventHandler handler = this.PropertyChanged;
            if ((handler != null)) {
                handler(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// Innermost container, serialized as a flat run of PRTransaction elements. Its list-style
    /// members all go through the PRTransaction property, so each one creates the list if needed
    /// and none fails on a list that was never initialized.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(TypeName="XMLTransportXMLTransportXMLTransport")]
    public class XMLTransportXMLTransportXMLTransport :
               INotifyPropertyChanged {
        /// <summary>
        /// XmlElement on a List writes each item as its own PRTransaction element directly under
        /// this one, with no wrapper element. On read, the serializer fills this list.
        /// </summary>
        [XmlElementAttribute(Type=typeof(PRTransaction), ElementName="PRTransaction", IsNullable=false)]
        public List<PRTransaction> __PRTransaction;

        /// <summary>
        /// DispId -4 is the COM new-enum identifier, so COM clients can iterate this object. C#
        /// foreach also binds to this public method by pattern, but items come back typed as object
        /// because the enumerator is non-generic.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(-4)]
        public System.Collections.IEnumerator GetEnumerator() {
            return this.PRTransaction.GetEnumerator();
        }

        /// <summary>
        /// Appends at the end; duplicate references and null are accepted, as List&lt;T&gt; allows.
        /// </summary>
        public void Add(PRTransaction obj) {
            this.PRTransaction.Add(obj);
        }

        /// <summary>
        /// Read-only indexer. An index outside 0 to Count-1 throws ArgumentOutOfRangeException from
        /// List&lt;T&gt;; replacing an item has to go through the PRTransaction list itself.
        /// </summary>
        [XmlIgnoreAttribute()]
        public PRTransaction this[int index] {
            get {
                return this.PRTransaction[index];
            }
        }

        [XmlIgnoreAttribute()]
        public int Count {
            get {
                return this.PRTransaction.Count;
            }
        }

        /// <summary>
        /// Empties the existing list instance rather than replacing it, so references already taken
        /// from the PRTransaction property see the empty list.
        /// </summary>
        public void Clear() {
            this.PRTransaction.Clear();
        }

        /// <summary>
        /// Fetches by index first, so an out-of-range index throws before anything changes. The
        /// item is then removed with List&lt;T&gt;.Remove, which matches by Equals, and the fetched
        /// item is returned.
        /// </summary>
        public PRTransaction Remove(int index) {
            PRTransaction obj = this.PRTransaction[index];
            this.PRTransaction.Remove(obj);
            return obj;
        }

        /// <summary>
        /// Removes only the first element equal to the argument and returns false, leaving the list
        /// unchanged, when there is none.
        /// </summary>
        public bool Remove(PRTransaction obj) {
            return this.PRTransaction.Remove(obj);
        }

        /// <summary>
        /// Backing list shared by every member above. Assigning a new list replaces it wholesale,
        /// and assigning null makes the next access start a new empty one.
        /// </summary>
        [XmlIgnoreAttribute()]
        public List<PRTransaction> PRTransaction {
            get {
                if ((this.__PRTransaction == null)) {
                    this.__PRTransaction = new List<PRTransaction>();
                }
                return this.__PRTransaction;
            }
            set {
                this.__PRTransaction = value;
            }
        }

        [field: System.NonSerializedAttribute()]
        public event PropertyChangedEventHandler PropertyChanged;

        private void RaisePropertyChanged(string propertyName) {
            PropertyChangedEventHandler handler = this.PropertyChanged;
            if ((handler != null)) {
                handler(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// One transaction record. Every element comes from a public double-underscore field, strings
    /// are stored and written without parsing, and each value-typed member pairs with a Specified
    /// flag that decides whether its element is written.
    /// </summary>
    [System.SerializableAttribute()]
    [XmlTypeAttribute(TypeName="PRTransaction")]
    public class PRTransaction : INotifyPropertyChanged {
        /// <summary>
        /// Amount is text, so no numeric format, range or rounding is applied; the string set is
        /// the string written.
        /// </summary>
        [XmlElementAttribute(ElementName="Amount", IsNullable=false, DataType="string")]
        public string __Amount;

        /// <summary>
        /// XML Schema byte is signed, from -128 to 127, which is why an sbyte carries it; the
        /// serializer converts between the two.
        /// </summary>
        [XmlElementAttribute(ElementName="RecordType", IsNullable=false, DataType="byte")]
        public sbyte __RecordType;

        /// <summary>
        /// XmlSerializer's Specified convention: a bool named after the member plus Specified
        /// decides whether the RecordType element is written, and it is set to true when the
        /// element is read. XmlIgnore keeps the flag itself out of the XML.
        /// </summary>
        [XmlIgnoreAttribute()]
        public bool __RecordTypeSpecified;

        /// <summary>
        /// Held as a string, so leading zeros survive, and no length or digit check happens in this
        /// class.
        /// </summary>
        [XmlElementAttribute(ElementName="RoutingNumber", IsNullable=false, DataType="string")]
        public string __RoutingNumber;

        [XmlElementAttribute(ElementName="RoutingCheckDigit", IsNullable=false, DataType="string")]
        public string __RoutingCheckDigit;

        [XmlElementAttribute(ElementName="IndividualAcctNumber", IsNullable=false, DataType="string")]
        public string __IndividualAcctNumber;

        [XmlElementAttribute(ElementName="IndividualName", IsNullable=false, DataType="string")]
        public string __IndividualName;

        [XmlElementAttribute(ElementName="IndividualFirstName", IsNullable=false, DataType="string")]
        public string __IndividualFirstName;

        [XmlElementAttribute(ElementName="IndividualMiddleName", IsNullable=false, DataType="string")]
        public string __IndividualMiddleName;

        [XmlElementAttribute(ElementName="IndividualLastName", IsNullable=false, DataType="string")]
        public string __IndividualLastName;

        [XmlElementAttribute(ElementName="IndividualID", IsNullable=false, DataType="string")]
        public string __IndividualID;

        /// <summary>
        /// Same signed-byte mapping and Specified pairing as RecordType.
        /// </summary>
        [XmlElementAttribute(ElementName="DataType", IsNullable=false, DataType="byte")]
        public sbyte __DataType;

        [XmlIgnoreAttribute()]
        public bool __DataTypeSpecified;

        [XmlElementAttribute(ElementName="EffectiveDate", IsNullable=false, DataType="string")]
        public string __EffectiveDate;

        /// <summary>
        /// Written as the XmlEnum text of this namespace's PrenoteStatus, so _2 becomes "2". Text
        /// that matches no member makes deserialization throw.
        /// </summary>
        [XmlElementAttribute(ElementName="Status", IsNullable=false)]
        public PrenoteStatus __Status;

        [XmlIgnoreAttribute()]
        public bool __StatusSpecified;

        /// <summary>
        /// The default member of ACHAccountType is _MinusOne. Because the constructor sets this
        /// flag, an untouched record writes TransactionCode as "-1".
        /// </summary>
        [XmlElementAttribute(ElementName="TransactionCode", IsNullable=false)]
        public ACHAccountType __TransactionCode;

        [XmlIgnoreAttribute()]
        public bool __TransactionCodeSpecified;

        /// <summary>
        /// The GUID fields are plain strings; nothing converts or checks their format, and the
        /// constructor starts each one empty.
        /// </summary>
        [XmlElementAttribute(ElementName="MasterGUID", IsNullable=false, DataType="string")]
        public string __MasterGUID;

        [XmlElementAttribute(ElementName="TransactionGUID", IsNullable=false, DataType="string")]
        public string __TransactionGUID;

        [XmlElementAttribute(ElementName="TransactionCenterGUID", IsNullable=false, DataType="string")]
        public string __TransactionCenterGUID;

        /// <summary>
        /// A string rather than a bool, so any text, including empty, passes through unchanged.
        /// </summary>
        [XmlElementAttribute(ElementName="SyncedWithPWA", IsNullable=false, DataType="string")]
        public string __SyncedWithPWA;

        [XmlElementAttribute(ElementName="SocialSecurityNumber", IsNullable=false, DataType="string")]
        public string __SocialSecurityNumber;

        /// <summary>
        /// Dates stay text, so the XML carries exactly the string the caller set, with no date
        /// parsing or time-zone handling.
        /// </summary>
        [XmlElementAttribute(ElementName="Birthdate", IsNullable=false, DataType="string")]
        public string __Birthdate;

        [XmlElementAttribute(ElementName="HireDate", IsNullable=false, DataType="string")]
        public string __HireDate;

        [XmlElementAttribute(ElementName="TerminationDate", IsNullable=false, DataType="string")]
        public string __TerminationDate;

        [XmlElementAttribute(ElementName="Department", IsNullable=false, DataType="string")]
        public string __Department;

        [XmlElementAttribute(ElementName="EmployeeAddressLine1", IsNullable=false, DataType="string")]
        public string __EmployeeAddressLine1;

        [XmlElementAttribute(ElementName="EmployeeAddressLine2", IsNullable=false, DataType="string")]
        public string __EmployeeAddressLine2;

        [XmlElementAttribute(ElementName="EmployeeCity", IsNullable=false, DataType="string")]
        public string __EmployeeCity;

        [XmlElementAttribute(ElementName="EmployeeState", IsNullable=false, DataType="string")]
        public string __EmployeeState;

        [XmlElementAttribute(ElementName="EmployeeZip", IsNullable=false, DataType="string")]
        public string __EmployeeZip;

        [XmlElementAttribute(ElementName="CompanyName", IsNullable=false, DataType="string")]
        public string __CompanyName;

        [XmlElementAttribute(ElementName="CompanyPhoneNumber", IsNullable=false, DataType="string")]
        public string __CompanyPhoneNumber;

        [XmlElementAttribute(ElementName="CompanyEmail", IsNullable=false, DataType="string")]
        public string __CompanyEmail;

        [XmlElementAttribute(ElementName="CompanyAddressLine1", IsNullable=false, DataType="string")]
        public string __CompanyAddressLine1;

        [XmlElementAttribute(ElementName="CompanyAddressLine2", IsNullable=false, DataType="string")]
        public string __CompanyAddressLine2;

        [XmlElementAttribute(ElementName="CompanyCity", IsNullable=false, DataType="string")]
        public string __CompanyCity;

        [XmlElementAttribute(ElementName="CompanyState", IsNullable=false, DataType="string")]
        public string __CompanyState;

        [XmlElementAttribute(ElementName="CompanyZip", IsNullable=false, DataType="string")]
        public string __CompanyZip;

        [XmlElementAttribute(ElementName="CompanyFEIN", IsNullable=false, DataType="string")]
        public string __CompanyFEIN;

        [XmlElementAttribute(ElementName="CompanyDDRoutingNumber", IsNullable=false, DataType="string")]
        public string __CompanyDDRoutingNumber;

        [XmlElementAttribute(ElementName="CompanyDDAccountNumber", IsNullable=false, DataType="string")]
        public string __CompanyDDAccountNumber;

        /// <summary>
        /// Unlike the other value-typed members, the constructor leaves this flag false. The
        /// CompanyDDAccountType element is therefore omitted until the property setter runs or the
        /// flag is set.
        /// </summary>
        [XmlElementAttribute(ElementName="CompanyDDAccountType", IsNullable=false)]
        public ACHAccountType __CompanyDDAccountType;

        [XmlIgnoreAttribute()]
        public bool __CompanyDDAccountTypeSpecified;

        /// <summary>
        /// Every property here follows one pattern: the getter returns the field, and the setter
        /// stores the value first, then raises PropertyChanged with the property name, so handlers
        /// read the new value. No equality check is made, so setting the same value again still
        /// notifies.
        /// </summary>
        [XmlIgnoreAttribute()]
        public string Amount {
            get {
                return this.__Amount;
            }
            set {
                this.__Amount = value;
                this.RaisePropertyChanged("Amount");
            }
        }

        [XmlIgnoreAttribute()]
        public sbyte RecordType {
            get {
                return this.__RecordType;
            }
            // Storing through this setter also marks the element present. Writing the __RecordType
            // field directly leaves the flag as it was.
            set {
                this.__RecordType = value;
                this.__RecordTypeSpecified = true;
                this.RaisePropertyChanged("RecordType");
            }
        }

        [XmlIgnoreAttribute()]
        public string RoutingNumber {
            get {
                return this.__RoutingNumber;
            }
            set {
                this.__RoutingNumber = value;
                this.RaisePropertyChanged("RoutingNumber");
            }
        }

        [XmlIgnoreAttribute()]
        public string RoutingCheckDigit {
            get {
                return this.__RoutingCheckDigit;
            }
            // A separate string, not computed from RoutingNumber; keeping the two consistent is up
            // to whoever sets them.
            set {
                this.__RoutingCheckDigit = value;
                this.RaisePropertyChanged("RoutingCheckDigit");
            }
        }

        [XmlIgnoreAttribute()]
        public string IndividualAcctNumber {
            get {
                return this.__IndividualAcctNumber;
            }
            set {
                this.__IndividualAcctNumber = value;
                this.RaisePropertyChanged("IndividualAcctNumber");
            }
        }

        [XmlIgnoreAttribute()]
        public string IndividualName {
            get {
                return this.__IndividualName;
            }
            set {
                this.__IndividualName = value;
                this.RaisePropertyChanged("IndividualName");
            }
        }

        [XmlIgnoreAttribute()]
        public string IndividualFirstName {
            get {
                return this.__IndividualFirstName;
            }
            set {
                this.__IndividualFirstName = value;
                this.RaisePropertyChanged("IndividualFirstName");
            }
        }

        /// <summary>
        /// The constructor leaves this null, so its element is left out of the XML until assigned.
        /// Setting it to an empty string writes an empty element instead.
        /// </summary>
        [XmlIgnoreAttribute()]
        public string IndividualMiddleName {
            get {
                return this.__IndividualMiddleName;
            }
            set {
                this.__IndividualMiddleName = value;
                this.RaisePropertyChanged("IndividualMiddleName");
            }
        }

        [XmlIgnoreAttribute()]
        public string IndividualLastName {
            get {
                return this.__IndividualLastName;
            }
            set {
                this.__IndividualLastName = value;
                this.RaisePropertyChanged("IndividualLastName");
            }
        }

        [XmlIgnoreAttribute()]
        public string IndividualID {
            get {
                return this.__IndividualID;
            }
            set {
                this.__IndividualID = value;
                this.RaisePropertyChanged("IndividualID");
            }
        }

        [XmlIgnoreAttribute()]
        public sbyte DataType {
            get {
                return this.__DataType;
            }
            // Marks DataType present, as the RecordType setter does.
            set {
                this.__DataType = value;
                this.__DataTypeSpecified = true;
                this.RaisePropertyChanged("DataType");
            }
        }

        [XmlIgnoreAttribute()]
        public string EffectiveDate {
            get {
                return this.__EffectiveDate;
            }
            set {
                this.__EffectiveDate = value;
                this.RaisePropertyChanged("EffectiveDate");
            }
        }

        [XmlIgnoreAttribute()]
        public PrenoteStatus Status {
            get {
                return this.__Status;
            }
            // The constructor already sets this flag, so a new record writes Status as "0" from
            // the default _0 member.
            set {
                this.__Status = value;
                this.__StatusSpecified = true;
                this.RaisePropertyChanged("Status");
            }
        }

        [XmlIgnoreAttribute()]
        public ACHAccountType TransactionCode {
            get {
                return this.__TransactionCode;
            }
            // Nothing in the properties sets the flag back to false once this runs.
            set {
                this.__TransactionCode = value;
                this.__TransactionCodeSpecified = true;
                this.RaisePropertyChanged("TransactionCode");
            }
        }

        [XmlIgnoreAttribute()]
        public string MasterGUID {
            get {
                return this.__MasterGUID;
            }
            set {
                this.__MasterGUID = value;
                this.RaisePropertyChanged("MasterGUID");
            }
        }

        [XmlIgnoreAttribute()]
        public string TransactionGUID {
            get {
                return this.__TransactionGUID;
            }
            set {
                this.__TransactionGUID = value;
                this.RaisePropertyChanged("TransactionGUID");
            }
        }

        [XmlIgnoreAttribute()]
        public string TransactionCenterGUID {
            get {
                return this.__TransactionCenterGUID;
            }
            set {
                this.__TransactionCenterGUID = value;
                this.RaisePropertyChanged("TransactionCenterGUID");
            }
        }

        [XmlIgnoreAttribute()]
        public string SyncedWithPWA {
            get {
                return this.__SyncedWithPWA;
            }
            set {
                this.__SyncedWithPWA = value;
                this.RaisePropertyChanged("SyncedWithPWA");
            }
        }

        /// <summary>
        /// Stored and written as the exact string given; separators or spaces pass through
        /// unchanged.
        /// </summary>
        [XmlIgnoreAttribute()]
        public string SocialSecurityNumber {
            get {
                return this.__SocialSecurityNumber;
            }
            set {
                this.__SocialSecurityNumber = value;
                this.RaisePropertyChanged("SocialSecurityNumber");
            }
        }

        [XmlIgnoreAttribute()]
        public string Birthdate {
            get {
                return this.__Birthdate;
            }
            set {
                this.__Birthdate = value;
                this.RaisePropertyChanged("Birthdate");
            }
        }

        /// <summary>
        /// HireDate, TerminationDate and Department are not set in the constructor, so they stay
        /// null and produce no element until assigned.
        /// </summary>
        [XmlIgnoreAttribute()]
        public string HireDate {
            get {
                return this.__HireDate;
            }
            set {
                this.__HireDate = value;
                this.RaisePropertyChanged("HireDate");
            }
        }

        [XmlIgnoreAttribute()]
        public string TerminationDate {
            get {
                return this.__TerminationDate;
            }
            set {
                this.__TerminationDate = value;
                this.RaisePropertyChanged("TerminationDate");
            }
        }

        [XmlIgnoreAttribute()]
        public string Department {
            get {
                return this.__Department;
            }
            set {
                this.__Department = value;
                this.RaisePropertyChanged("Department");
            }
        }

        /// <summary>
        /// Both employee address lines start null and are omitted on write. The city, state and zip
        /// start empty and produce elements unless set to null.
        /// </summary>
        [XmlIgnoreAttribute()]
        public string EmployeeAddressLine1 {
            get {
                return this.__EmployeeAddressLine1;
            }
            set {
                this.__EmployeeAddressLine1 = value;
                this.RaisePropertyChanged("EmployeeAddressLine1");
            }
        }

        [XmlIgnoreAttribute()]
        public string EmployeeAddressLine2 {
            get {
                return this.__EmployeeAddressLine2;
            }
            set {
                this.__EmployeeAddressLine2 = value;
                this.RaisePropertyChanged("EmployeeAddressLine2");
            }
        }

        [XmlIgnoreAttribute()]
        public string EmployeeCity {
            get {
                return this.__EmployeeCity;
            }
            set {
                this.__EmployeeCity = value;
                this.RaisePropertyChanged("EmployeeCity");
            }
        }

        [XmlIgnoreAttribute()]
        public string EmployeeState {
            get {
                return this.__EmployeeState;
            }
            set {
                this.__EmployeeState = value;
                this.RaisePropertyChanged("EmployeeState");
            }
        }

        [XmlIgnoreAttribute()]
        public string EmployeeZip {
            get {
                return this.__EmployeeZip;
            }
            set {
                this.__EmployeeZip = value;
                this.RaisePropertyChanged("EmployeeZip");
            }
        }

        [XmlIgnoreAttribute()]
        public string CompanyName {
            get {
                return this.__CompanyName;
            }
            set {
                this.__CompanyName = value;
                this.RaisePropertyChanged("CompanyName");
            }
        }

        /// <summary>
        /// Company phone, email and both address lines start null; the other company string fields
        /// start empty.
        /// </summary>
        [XmlIgnoreAttribute()]
        public string CompanyPhoneNumber {
            get {
                return this.__CompanyPhoneNumber;
            }
            set {
                this.__CompanyPhoneNumber = value;
                this.RaisePropertyChanged("CompanyPhoneNumber");
            }
        }

        [XmlIgnoreAttribute()]
        public string CompanyEmail {
            get {
                return this.__CompanyEmail;
            }
            set {
                this.__CompanyEmail = value;
                this.RaisePropertyChanged("CompanyEmail");
            }
        }

        [XmlIgnoreAttribute()]
        public string CompanyAddressLine1 {
            get {
                return this.__CompanyAddressLine1;
            }
            set {
                this.__CompanyAddressLine1 = value;
                this.RaisePropertyChanged("CompanyAddressLine1");
            }
        }

        [XmlIgnoreAttribute()]
        public string CompanyAddressLine2 {
            get {
                return this.__CompanyAddressLine2;
            }
            set {
                this.__CompanyAddressLine2 = value;
                this.RaisePropertyChanged("CompanyAddressLine2");
            }
        }

        [XmlIgnoreAttribute()]
        public string CompanyCity {
            get {
                return this.__CompanyCity;
            }
            set {
                this.__CompanyCity = value;
                this.RaisePropertyChanged("CompanyCity");
            }
        }

        [XmlIgnoreAttribute()]
        public string CompanyState {
            get {
                return this.__CompanyState;
            }
            set {
                this.__CompanyState = value;
                this.RaisePropertyChanged("CompanyState");
            }
        }

        [XmlIgnoreAttribute()]
        public string CompanyZip {
            get {
                return this.__CompanyZip;
            }
            set {
                this.__CompanyZip = value;
                this.RaisePropertyChanged("CompanyZip");
            }
        }

        /// <summary>
        /// Text like the other identifiers, so leading zeros and dashes survive.
        /// </summary>
        [XmlIgnoreAttribute()]
        public string CompanyFEIN {
            get {
                return this.__CompanyFEIN;
            }
            set {
                this.__CompanyFEIN = value;
                this.RaisePropertyChanged("CompanyFEIN");
            }
        }

        [XmlIgnoreAttribute()]
        public string CompanyDDRoutingNumber {
            get {
                return this.__CompanyDDRoutingNumber;
            }
            set {
                this.__CompanyDDRoutingNumber = value;
                this.RaisePropertyChanged("CompanyDDRoutingNumber");
            }
        }

        [XmlIgnoreAttribute()]
        public string CompanyDDAccountNumber {
            get {
                return this.__CompanyDDAccountNumber;
            }
            set {
                this.__CompanyDDAccountNumber = value;
                this.RaisePropertyChanged("CompanyDDAccountNumber");
            }
        }

        [XmlIgnoreAttribute()]
        public ACHAccountType CompanyDDAccountType {
            get {
                return this.__CompanyDDAccountType;
            }
            set {
                // Inside this class, only this setter sets the flag to true for
                // CompanyDDAccountType.
                this.__CompanyDDAccountType = value;
                this.__CompanyDDAccountTypeSpecified = true;
                this.RaisePropertyChanged("CompanyDDAccountType");
            }
        }

        /// <summary>
        /// Values go through the setters, which raise PropertyChanged, but no handler can be
        /// attached yet, so nothing fires. 24 strings get empty values and 11 stay null. Four of
        /// the five Specified flags are set directly, so a fresh record writes RecordType 0,
        /// DataType 0, Status "0" and TransactionCode "-1".
        /// </summary>
        public PRTransaction() {
            this.Amount = string.Empty;
            // Set directly rather than through RecordType, so __RecordType keeps its default 0 but
            // is still written.
            this.__RecordTypeSpecified = true;
            this.RoutingNumber = string.Empty;
            this.RoutingCheckDigit = string.Empty;
            this.IndividualAcctNumber = string.Empty;
            this.IndividualName = string.Empty;
            this.IndividualFirstName = string.Empty;
            this.IndividualID = string.Empty;
            this.__DataTypeSpecified = true;
            this.EffectiveDate = string.Empty;
            this.__StatusSpecified = true;
            this.__TransactionCodeSpecified = true;
            this.MasterGUID = string.Empty;
            this.TransactionGUID = string.Empty;
            this.TransactionCenterGUID = string.Empty;
            this.SyncedWithPWA = string.Empty;
            this.SocialSecurityNumber = string.Empty;
            this.Birthdate = string.Empty;
            this.EmployeeCity = string.Empty;
            this.EmployeeState = string.Empty;
            this.EmployeeZip = string.Empty;
            this.CompanyName = string.Empty;
            this.CompanyCity = string.Empty;
            this.CompanyState = string.Empty;
            this.CompanyZip = string.Empty;
            this.CompanyFEIN = string.Empty;
            this.CompanyDDRoutingNumber = string.Empty;
            this.CompanyDDAccountNumber = string.Empty;
        }

        /// <summary>
        /// Excluded from binary serialization, so subscribers are not carried along with the
        /// record.
        /// </summary>
        [field: System.NonSerializedAttribute()]
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Copies the delegate to a local before the null test, so an unsubscribe on another thread
        /// between test and call cannot leave a null to invoke.
        /// </summary>
        private void RaisePropertyChanged(string propertyName) {
            PropertyChangedEventHandler handler = this.PropertyChanged;
            if ((handler != null)) {
                handler(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }
}

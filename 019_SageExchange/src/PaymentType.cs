/*
 * Defines XML-serializable request classes. Request_v1 is the root; it holds an ApplicationType,
 * an ArrayOfPaymentType of PaymentType entries and many other optional sections, and each
 * PaymentType holds a ClientType and further sections. Every class pairs a public
 * double-underscore field, which carries the XmlElement attribute that XmlSerializer reads and
 * writes, with an XmlIgnore property for code to use. Getters of class-typed properties create an
 * empty instance on first read, so reading a section is enough to make it appear in the XML, while
 * null fields are omitted. String setters and IsSplitPayment raise PropertyChanged; object-valued
 * setters do not.
 */
namespace Sage.Exchange {
    using System.Xml.Serialization;
    using System;

    /// <summary>
    /// Identity block of a request; its four strings are written as the ApplicationID, LanguageID,
    /// ClientID and ClientKey elements, and each is left out while null.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "ApplicationType")]
    public class ApplicationType : object, System.ComponentModel.INotifyPropertyChanged
    {
        /// <summary>
        /// Public so XmlSerializer can reach it; assigning this field directly skips the
        /// PropertyChanged notification that the ApplicationID property raises.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "ApplicationID", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __ApplicationID;
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "LanguageID", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __LanguageID;
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "ClientID", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __ClientID;
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "ClientKey", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __ClientKey;
        /// <summary>
        /// XmlIgnore keeps the property from being written a second time beside its backing field.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public string ApplicationID {
            get {
                return this.__ApplicationID;
            }
            // Notifies on every assignment, even when the new value equals the old one.
            set {
                this.__ApplicationID = value;
                this.RaisePropertyChanged("ApplicationID");
            }
        }
        [System.Xml.Serialization.XmlIgnore()]
        public string LanguageID {
            get {
                return this.__LanguageID;
            }
            set {
                this.__LanguageID = value;
                this.RaisePropertyChanged("LanguageID");
            }
        }
        [System.Xml.Serialization.XmlIgnore()]
        public string ClientID {
            get {
                return this.__ClientID;
            }
            set {
                this.__ClientID = value;
                this.RaisePropertyChanged("ClientID");
            }
        }
        [System.Xml.Serialization.XmlIgnore()]
        public string ClientKey {
            get {
                return this.__ClientKey;
            }
            set {
                this.__ClientKey = value;
                this.RaisePropertyChanged("ClientKey");
            }
        }
        /// <summary>
        /// The field: target applies NonSerialized to the compiler-generated delegate field, so
        /// binary serialization of this [Serializable] class skips event subscribers instead of
        /// trying to serialize them.
        /// </summary>
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Copies the delegate to a local first, so a handler removed on another thread between the
        /// null check and the call can't cause a NullReferenceException.
        /// </summary>
        private void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// Root element of a request; each section is written only if its field is non-null when the
    /// object is serialized.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlRootAttribute(ElementName = "Request_v1", IsNullable = false)]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "Request_v1")]
    public class Request_v1 : object, System.ComponentModel.INotifyPropertyChanged
    {
        /// <summary>
        /// IsNullable = false means a null __Application is left out entirely rather than written
        /// as an xsi:nil element; the same holds for every section field below.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.ApplicationType), ElementName = "Application", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.ApplicationType __Application;
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.ArrayOfPaymentType), ElementName = "Payments", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.ArrayOfPaymentType __Payments;
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.BatchType), ElementName = "Batch", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.BatchType __Batch;
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.ArrayOfTransactionStatusQueryType), ElementName = "TransactionStatusQueries", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.ArrayOfTransactionStatusQueryType __TransactionStatusQueries;
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.ArrayOfRecurringStatusQueryType), ElementName = "RecurringStatusQueries", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.ArrayOfRecurringStatusQueryType __RecurringStatusQueries;
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.VaultStatusQueryType), ElementName = "VaultStatusQuery", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.VaultStatusQueryType __VaultStatusQuery;
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.VaultOperationType), ElementName = "VaultOperation", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.VaultOperationType __VaultOperation;
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.VaultAccountType), ElementName = "VaultAccount", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.VaultAccountType __VaultAccount;
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.UIType), ElementName = "UI", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.UIType __UI;
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.AccountQueryType), ElementName = "AccountQuery", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.AccountQueryType __AccountQuery;
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.PostbackType), ElementName = "Postback", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.PostbackType __Postback;
        /// <summary>
        /// A bool can't be null, so whether it is written depends on __IsSplitPaymentSpecified,
        /// which XmlSerializer pairs with this field through the Specified naming convention.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "IsSplitPayment", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="boolean")]
        public bool __IsSplitPayment;
        /// <summary>
        /// When false, no IsSplitPayment element is written; the constructor and the IsSplitPayment
        /// setter both set it to true.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public bool __IsSplitPaymentSpecified;
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.HeathcareSignatureType), ElementName = "HealthcareSignature", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.HeathcareSignatureType __HealthcareSignature;
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.TerminalItemListDisplayType), ElementName = "TerminalItemListDisplay", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.TerminalItemListDisplayType __TerminalItemListDisplay;
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.TerminalDebitConfigurationType), ElementName = "TerminalDebitConfiguration", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.TerminalDebitConfigurationType __TerminalDebitConfiguration;
        /// <summary>
        /// On a fresh request, reading Application creates an empty ApplicationType, so
        /// req.Application.ClientID = id builds the nested element without a separate allocation.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.ApplicationType Application {
            get {
                if ((this.__Application == null)) {
                    this.__Application = new Sage.Exchange.ApplicationType();
                }
                return this.__Application;
            }
            // Assigning null removes the section from the output, until the next read of the
            // property creates an empty one again.
            set {
                this.__Application = value;
            }
        }
        /// <summary>
        /// Reading Payments and calling Add fills the list that is written as the Payments element.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.ArrayOfPaymentType Payments {
            get {
                if ((this.__Payments == null)) {
                    this.__Payments = new Sage.Exchange.ArrayOfPaymentType();
                }
                return this.__Payments;
            }
            set {
                this.__Payments = value;
            }
        }
        /// <summary>
        /// The getter never returns null, so a test like req.Batch == null is always false and also
        /// creates a Batch, which is then serialized as an empty element.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.BatchType Batch {
            get {
                if ((this.__Batch == null)) {
                    this.__Batch = new Sage.Exchange.BatchType();
                }
                return this.__Batch;
            }
            set {
                this.__Batch = value;
            }
        }
        /// <summary>
        /// To check whether a section has been set without creating it, look at the
        /// __TransactionStatusQueries field instead of the property.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.ArrayOfTransactionStatusQueryType TransactionStatusQueries {
            get {
                if ((this.__TransactionStatusQueries == null)) {
                    this.__TransactionStatusQueries = new Sage.Exchange.ArrayOfTransactionStatusQueryType();
                }
                return this.__TransactionStatusQueries;
            }
            set {
                this.__TransactionStatusQueries = value;
            }
        }
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.ArrayOfRecurringStatusQueryType RecurringStatusQueries {
            get {
                if ((this.__RecurringStatusQueries == null)) {
                    this.__RecurringStatusQueries = new Sage.Exchange.ArrayOfRecurringStatusQueryType();
                }
                return this.__RecurringStatusQueries;
            }
            set {
                this.__RecurringStatusQueries = value;
            }
        }
        /// <summary>
        /// Later reads return the same instance, so changes made through it stay in the request.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.VaultStatusQueryType VaultStatusQuery {
            get {
                if ((this.__VaultStatusQuery == null)) {
                    this.__VaultStatusQuery = new Sage.Exchange.VaultStatusQueryType();
                }
                return this.__VaultStatusQuery;
            }
            set {
                this.__VaultStatusQuery = value;
            }
        }
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.VaultOperationType VaultOperation {
            get {
                if ((this.__VaultOperation == null)) {
                    this.__VaultOperation = new Sage.Exchange.VaultOperationType();
                }
                return this.__VaultOperation;
            }
            set {
                this.__VaultOperation = value;
            }
        }
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.VaultAccountType VaultAccount {
            get {
                if ((this.__VaultAccount == null)) {
                    this.__VaultAccount = new Sage.Exchange.VaultAccountType();
                }
                return this.__VaultAccount;
            }
            set {
                this.__VaultAccount = value;
            }
        }
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.UIType UI {
            get {
                if ((this.__UI == null)) {
                    this.__UI = new Sage.Exchange.UIType();
                }
                return this.__UI;
            }
            set {
                this.__UI = value;
            }
        }
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.AccountQueryType AccountQuery {
            get {
                if ((this.__AccountQuery == null)) {
                    this.__AccountQuery = new Sage.Exchange.AccountQueryType();
                }
                return this.__AccountQuery;
            }
            set {
                this.__AccountQuery = value;
            }
        }
        /// <summary>
        /// This request-level Postback is a different element from the Postback inside each
        /// PaymentType, although both use PostbackType.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.PostbackType Postback {
            get {
                if ((this.__Postback == null)) {
                    this.__Postback = new Sage.Exchange.PostbackType();
                }
                return this.__Postback;
            }
            set {
                this.__Postback = value;
            }
        }
        /// <summary>
        /// Any assignment, false included, marks the value as specified, so an explicit false is
        /// written as a false element.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public bool IsSplitPayment {
            get {
                return this.__IsSplitPayment;
            }
            set {
                this.__IsSplitPayment = value;
                this.__IsSplitPaymentSpecified = true;
                this.RaisePropertyChanged("IsSplitPayment");
            }
        }
        /// <summary>
        /// Written under the element name HealthcareSignature, whatever the property's type name.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.HeathcareSignatureType HealthcareSignature {
            get {
                if ((this.__HealthcareSignature == null)) {
                    this.__HealthcareSignature = new Sage.Exchange.HeathcareSignatureType();
                }
                return this.__HealthcareSignature;
            }
            set {
                this.__HealthcareSignature = value;
            }
        }
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.TerminalItemListDisplayType TerminalItemListDisplay {
            get {
                if ((this.__TerminalItemListDisplay == null)) {
                    this.__TerminalItemListDisplay = new Sage.Exchange.TerminalItemListDisplayType();
                }
                return this.__TerminalItemListDisplay;
            }
            set {
                this.__TerminalItemListDisplay = value;
            }
        }
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.TerminalDebitConfigurationType TerminalDebitConfiguration {
            get {
                if ((this.__TerminalDebitConfiguration == null)) {
                    this.__TerminalDebitConfiguration = new Sage.Exchange.TerminalDebitConfigurationType();
                }
                return this.__TerminalDebitConfiguration;
            }
            set {
                this.__TerminalDebitConfiguration = value;
            }
        }
        /// <summary>
        /// Starts with __IsSplitPaymentSpecified true, so a request that never touches
        /// IsSplitPayment still writes IsSplitPayment as false; clear the field to leave the
        /// element out.
        /// </summary>
        public Request_v1() {
            this.__IsSplitPaymentSpecified = true;
        }
        /// <summary>
        /// Only the IsSplitPayment setter raises this event; replacing a section object does not
        /// notify listeners.
        /// </summary>
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        private void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// List wrapper written as the Payments element. Because the list field uses XmlElement rather
    /// than XmlArray, each entry is a PaymentType child directly under it with no extra wrapper.
    /// Every member goes through the lazy PaymentType property, so none of them sees a null list.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "ArrayOfPaymentType")]
    public class ArrayOfPaymentType : object, System.ComponentModel.INotifyPropertyChanged
    {
        /// <summary>
        /// Unlike the other fields, IsNullable is true here, so a null entry in the list is written
        /// as a PaymentType element marked xsi:nil and keeps its position.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.PaymentType), ElementName = "PaymentType", IsNullable = true, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public System.Collections.Generic.List<Sage.Exchange.PaymentType> __PaymentType;
        /// <summary>
        /// DispId -4 is the COM enumeration ID, which lets COM clients iterate with For Each; the
        /// enumerator comes from the underlying List.
        /// </summary>
        [System.Runtime.InteropServices.DispId(-4)]
        public System.Collections.IEnumerator GetEnumerator() {
            return ((System.Collections.IEnumerator)(this.PaymentType.GetEnumerator()));
        }
        public void Add(Sage.Exchange.PaymentType obj) {
            this.PaymentType.Add(obj);
        }
        /// <summary>
        /// Read-only access by position; an index outside 0 to Count-1 throws
        /// ArgumentOutOfRangeException from the List.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.PaymentType this[int index] {
            get {
                return this.PaymentType[index];
            }
        }
        [System.Xml.Serialization.XmlIgnore()]
        public int Count {
            get {
                return this.PaymentType.Count;
            }
        }
        public void Clear() {
            this.PaymentType.Clear();
        }
        /// <summary>
        /// Takes the entry at index and then removes the first list entry equal to it. If the same
        /// PaymentType object sits at indexes 0 and 2, Remove(2) drops the one at index 0 and
        /// returns that object; either way the list shrinks by one.
        /// </summary>
        public Sage.Exchange.PaymentType Remove(int index) {
            Sage.Exchange.PaymentType tempType = PaymentType[index];
            this.PaymentType.Remove(tempType);
            return tempType;
        }
        /// <summary>
        /// Returns false when obj is not in the list; PaymentType does not override Equals, so
        /// entries are matched by reference.
        /// </summary>
        public bool Remove(Sage.Exchange.PaymentType obj) {
            return this.PaymentType.Remove(obj);
        }
        /// <summary>
        /// Settable so a whole list can be swapped in; assigning null is undone on the next read,
        /// which supplies a new empty list.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public System.Collections.Generic.List<Sage.Exchange.PaymentType> PaymentType {
            get {
                if ((this.__PaymentType == null)) {
                    this.__PaymentType = new System.Collections.Generic.List<Sage.Exchange.PaymentType>();
                }
                return this.__PaymentType;
            }
            set {
                this.__PaymentType = value;
            }
        }
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        private void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// One payment entry inside ArrayOfPaymentType. Every section is optional and follows
    /// Request_v1's lazy-create pattern, so only sections that were read or assigned appear in the
    /// XML.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "PaymentType")]
    public class PaymentType :  object, System.ComponentModel.INotifyPropertyChanged
    {
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.ClientType), ElementName = "Client", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.ClientType __Client;
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.MerchantType), ElementName = "Merchant", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.MerchantType __Merchant;
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.TransactionBaseType), ElementName = "TransactionBase", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.TransactionBaseType __TransactionBase;
        /// <summary>
        /// Customer and ShippingRecipient are separate fields of the same PersonType; assigning one
        /// PersonType object to both writes its contents twice, under two element names.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.PersonType), ElementName = "Customer", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.PersonType __Customer;
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.PersonType), ElementName = "ShippingRecipient", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.PersonType __ShippingRecipient;
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.Level2Type), ElementName = "Level2", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.Level2Type __Level2;
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.Level3Type), ElementName = "Level3", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.Level3Type __Level3;
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.RecurringType), ElementName = "Recurring", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.RecurringType __Recurring;
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.VaultStorageType), ElementName = "VaultStorage", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.VaultStorageType __VaultStorage;
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.PostbackType), ElementName = "Postback", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.PostbackType __Postback;
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(Sage.Exchange.HealthcareType), ElementName = "Healthcare", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public Sage.Exchange.HealthcareType __Healthcare;
        /// <summary>
        /// For example, p.Client.ID = id gives a Client element containing only ID, because the
        /// null Key is omitted.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.ClientType Client {
            get {
                if ((this.__Client == null)) {
                    this.__Client = new Sage.Exchange.ClientType();
                }
                return this.__Client;
            }
            set {
                this.__Client = value;
            }
        }
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.MerchantType Merchant {
            get {
                if ((this.__Merchant == null)) {
                    this.__Merchant = new Sage.Exchange.MerchantType();
                }
                return this.__Merchant;
            }
            set {
                this.__Merchant = value;
            }
        }
        /// <summary>
        /// Reading TransactionBase on a fresh payment creates an empty TransactionBaseType that is
        /// serialized even if nothing is set on it.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.TransactionBaseType TransactionBase {
            get {
                if ((this.__TransactionBase == null)) {
                    this.__TransactionBase = new Sage.Exchange.TransactionBaseType();
                }
                return this.__TransactionBase;
            }
            set {
                this.__TransactionBase = value;
            }
        }
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.PersonType Customer {
            get {
                if ((this.__Customer == null)) {
                    this.__Customer = new Sage.Exchange.PersonType();
                }
                return this.__Customer;
            }
            set {
                this.__Customer = value;
            }
        }
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.PersonType ShippingRecipient {
            get {
                if ((this.__ShippingRecipient == null)) {
                    this.__ShippingRecipient = new Sage.Exchange.PersonType();
                }
                return this.__ShippingRecipient;
            }
            set {
                this.__ShippingRecipient = value;
            }
        }
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.Level2Type Level2 {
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
        /// <summary>
        /// Level2 and Level3 are independent; reading one does not create the other.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.Level3Type Level3 {
            get {
                if ((this.__Level3 == null)) {
                    this.__Level3 = new Sage.Exchange.Level3Type();
                }
                return this.__Level3;
            }
            set {
                this.__Level3 = value;
            }
        }
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.RecurringType Recurring {
            get {
                if ((this.__Recurring == null)) {
                    this.__Recurring = new Sage.Exchange.RecurringType();
                }
                return this.__Recurring;
            }
            set {
                this.__Recurring = value;
            }
        }
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.VaultStorageType VaultStorage {
            get {
                if ((this.__VaultStorage == null)) {
                    this.__VaultStorage = new Sage.Exchange.VaultStorageType();
                }
                return this.__VaultStorage;
            }
            set {
                this.__VaultStorage = value;
            }
        }
        /// <summary>
        /// Belongs to this payment only and is independent of Request_v1.Postback.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.PostbackType Postback {
            get {
                if ((this.__Postback == null)) {
                    this.__Postback = new Sage.Exchange.PostbackType();
                }
                return this.__Postback;
            }
            set {
                this.__Postback = value;
            }
        }
        [System.Xml.Serialization.XmlIgnore()]
        public Sage.Exchange.HealthcareType Healthcare {
            get {
                if ((this.__Healthcare == null)) {
                    this.__Healthcare = new Sage.Exchange.HealthcareType();
                }
                return this.__Healthcare;
            }
            set {
                this.__Healthcare = value;
            }
        }
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        private void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// Key and ID pair written inside a payment's Client element; both setters notify listeners,
    /// and each value is omitted while null.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "ClientType")]
    public class ClientType : object, System.ComponentModel.INotifyPropertyChanged
    {
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "Key", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __Key;
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "ID", IsNullable = false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __ID;
        [System.Xml.Serialization.XmlIgnore()]
        public string Key {
            get {
                return this.__Key;
            }
            // Setting Key through the property raises PropertyChanged("Key"); writing __Key
            // directly does not.
            set {
                this.__Key = value;
                this.RaisePropertyChanged("Key");
            }
        }
        [System.Xml.Serialization.XmlIgnore()]
        public string ID {
            get {
                return this.__ID;
            }
            set {
                this.__ID = value;
                this.RaisePropertyChanged("ID");
            }
        }
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        private void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
}

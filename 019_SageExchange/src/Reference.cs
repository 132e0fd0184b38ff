/*
 * Defines XML-serializable data classes for line items, recurring schedules, vault storage,
 * postbacks, healthcare amounts, batches and transaction status queries, plus two list wrappers.
 * In each class XmlSerializer reads and writes the double-underscore public fields, which carry
 * the XmlElement attributes. The same-named properties are marked XmlIgnore and serve calling
 * code: a setter stores the field, sets its Specified flag when it has one, and raises
 * PropertyChanged. Every int and double field is paired with a bool Specified field that decides
 * whether its element is written, and constructors set all those flags to true, so such elements
 * are written with default values unless a flag is cleared. Some object-valued properties create
 * their object on first read, and that makes the element appear in the output.
 */
namespace Sage.Exchange {
    /// <summary>
    /// One line item. String members have no Specified flag and are declared with IsNullable false,
    /// so XmlSerializer leaves a string element out when its field is null. Each numeric element is
    /// written whenever its Specified flag is true.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "Level3LineItemType")]
    public class Level3LineItemType : object, System.ComponentModel.INotifyPropertyChanged {
        /// <summary>
        /// XmlSerializer binds to this public field, not to the CommodityCode property, so code
        /// that assigns the field directly skips the change notification.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "CommodityCode", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __CommodityCode;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "Description", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __Description;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "ProductCode", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __ProductCode;

        /// <summary>
        /// The serializer pairs this field with __QuantitySpecified by taking the full field name
        /// plus the Specified suffix. If one is renamed without the other, the pairing is lost and
        /// the element is always written.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "Quantity", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "int")]
        public int __Quantity;

        /// <summary>
        /// XmlIgnore keeps the flag itself out of the XML, but the serializer still reads it to
        /// decide whether a Quantity element is emitted at all.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __QuantitySpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "UnitOfMeasure", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __UnitOfMeasure;

        /// <summary>
        /// DataType double maps to xs:double, so the number is written in a culture-independent
        /// form, for example 12.5 rather than a comma-separated local format.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "UnitCost", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "double")]
        public double __UnitCost;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __UnitCostSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "TaxAmount", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "double")]
        public double __TaxAmount;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __TaxAmountSpecified;

        /// <summary>
        /// TaxRate and TaxAmount can both be specified at once, and neither is computed from the
        /// other or from UnitCost. Each holds exactly the value it was given.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "TaxRate", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "double")]
        public double __TaxRate;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __TaxRateSpecified;

        /// <summary>
        /// Written whenever its flag is true, even when DiscountIndicator is null. The two members
        /// are not linked in this class.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "DiscountAmount", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "double")]
        public double __DiscountAmount;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __DiscountAmountSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "AlternateTaxIdentifier", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __AlternateTaxIdentifier;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "TaxTypeApplied", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __TaxTypeApplied;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "DiscountIndicator", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __DiscountIndicator;

        /// <summary>
        /// A null field omits the element. An empty string is still written, as an empty element.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "NetGrossIndicator", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __NetGrossIndicator;

        /// <summary>
        /// Not derived from Quantity and UnitCost. A caller that wants 3 × 2.50 to appear here must
        /// assign 7.50 itself.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "ExtendedItemAmount", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "double")]
        public double __ExtendedItemAmount;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __ExtendedItemAmountSpecified;

        /// <summary>
        /// Like the other string members, it is left out of the XML only by leaving it null.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "DebitCreditIndicator", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __DebitCreditIndicator;

        /// <summary>
        /// The setter does not compare old and new values, so assigning the same text again still
        /// raises PropertyChanged.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string CommodityCode {
            get {
                return this.__CommodityCode;
            }
            set {
                this.__CommodityCode = value;
                this.RaisePropertyChanged("CommodityCode");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string Description {
            get {
                return this.__Description;
            }
            set {
                this.__Description = value;
                this.RaisePropertyChanged("Description");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string ProductCode {
            get {
                return this.__ProductCode;
            }
            set {
                this.__ProductCode = value;
                this.RaisePropertyChanged("ProductCode");
            }
        }

        /// <summary>
        /// The setter turns __QuantitySpecified back on. After a caller clears that flag, any later
        /// assignment, even of 0, brings the element back into the output.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int Quantity {
            get {
                return this.__Quantity;
            }
            set {
                this.__Quantity = value;
                this.__QuantitySpecified = true;
                this.RaisePropertyChanged("Quantity");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string UnitOfMeasure {
            get {
                return this.__UnitOfMeasure;
            }
            set {
                this.__UnitOfMeasure = value;
                this.RaisePropertyChanged("UnitOfMeasure");
            }
        }

        /// <summary>
        /// Example: on a new item, UnitCost = 12.5 stores 12.5, keeps the flag true, raises
        /// PropertyChanged with "UnitCost", and the serializer then writes a UnitCost element
        /// containing 12.5.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public double UnitCost {
            get {
                return this.__UnitCost;
            }
            set {
                this.__UnitCost = value;
                this.__UnitCostSpecified = true;
                this.RaisePropertyChanged("UnitCost");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public double TaxAmount {
            get {
                return this.__TaxAmount;
            }
            set {
                this.__TaxAmount = value;
                this.__TaxAmountSpecified = true;
                this.RaisePropertyChanged("TaxAmount");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public double TaxRate {
            get {
                return this.__TaxRate;
            }
            set {
                this.__TaxRate = value;
                this.__TaxRateSpecified = true;
                this.RaisePropertyChanged("TaxRate");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public double DiscountAmount {
            get {
                return this.__DiscountAmount;
            }
            set {
                this.__DiscountAmount = value;
                this.__DiscountAmountSpecified = true;
                this.RaisePropertyChanged("DiscountAmount");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string AlternateTaxIdentifier {
            get {
                return this.__AlternateTaxIdentifier;
            }
            set {
                this.__AlternateTaxIdentifier = value;
                this.RaisePropertyChanged("AlternateTaxIdentifier");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string TaxTypeApplied {
            get {
                return this.__TaxTypeApplied;
            }
            set {
                this.__TaxTypeApplied = value;
                this.RaisePropertyChanged("TaxTypeApplied");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string DiscountIndicator {
            get {
                return this.__DiscountIndicator;
            }
            set {
                this.__DiscountIndicator = value;
                this.RaisePropertyChanged("DiscountIndicator");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string NetGrossIndicator {
            get {
                return this.__NetGrossIndicator;
            }
            set {
                this.__NetGrossIndicator = value;
                this.RaisePropertyChanged("NetGrossIndicator");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public double ExtendedItemAmount {
            get {
                return this.__ExtendedItemAmount;
            }
            set {
                this.__ExtendedItemAmount = value;
                this.__ExtendedItemAmountSpecified = true;
                this.RaisePropertyChanged("ExtendedItemAmount");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string DebitCreditIndicator {
            get {
                return this.__DebitCreditIndicator;
            }
            set {
                this.__DebitCreditIndicator = value;
                this.RaisePropertyChanged("DebitCreditIndicator");
            }
        }

        /// <summary>
        /// Every numeric element starts as specified, so a new item serializes all six numbers as 0
        /// unless the matching Specified field is set to false. Clear a flag after the last
        /// assignment to its property, because each setter sets it again. XmlSerializer also runs
        /// this constructor when it creates an instance while reading.
        /// </summary>
        public Level3LineItemType() {
            this.__QuantitySpecified = true;
            this.__UnitCostSpecified = true;
            this.__TaxAmountSpecified = true;
            this.__TaxRateSpecified = true;
            this.__DiscountAmountSpecified = true;
            this.__ExtendedItemAmountSpecified = true;
        }

        /// <summary>
        /// The field: target puts NonSerialized on the event's delegate field, so binary
        /// serialization does not try to copy subscribers. A deserialized copy starts with no
        /// handlers.
        /// </summary>
        [field: System.NonSerializedAttribute()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Copies the delegate to a local before the null test. A handler removed on another thread
        /// between the test and the call then cannot leave a null delegate to invoke.
        /// </summary>
        private void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// Describes a repeating schedule. Numbers and the two typed members each have a Specified
    /// flag, while StartDate is a plain string that is not parsed or checked here.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "RecurringType")]
    public class RecurringType : object, System.ComponentModel.INotifyPropertyChanged {
        /// <summary>
        /// With a Specified flag beside it, this element is left out only by setting
        /// __ScheduleSpecified to false, the same way as the numeric fields.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "Schedule", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public ScheduleType __Schedule;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __ScheduleSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "Interval", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "int")]
        public int __Interval;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __IntervalSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "DayOfMonth", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "int")]
        public int __DayOfMonth;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __DayOfMonthSpecified;

        /// <summary>
        /// Held as text rather than a date type, so whatever string is assigned is written as is,
        /// with no format conversion.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "StartDate", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __StartDate;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "Amount", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "double")]
        public double __Amount;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __AmountSpecified;

        /// <summary>
        /// No range is enforced. A value of 0 or a negative count is stored and written exactly as
        /// given.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "TimesToProcess", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "int")]
        public int __TimesToProcess;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __TimesToProcessSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "NonBusinessDay", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public NonBusinessDayType __NonBusinessDay;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __NonBusinessDaySpecified;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ScheduleType Schedule {
            get {
                return this.__Schedule;
            }
            set {
                this.__Schedule = value;
                this.__ScheduleSpecified = true;
                this.RaisePropertyChanged("Schedule");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int Interval {
            get {
                return this.__Interval;
            }
            set {
                this.__Interval = value;
                this.__IntervalSpecified = true;
                this.RaisePropertyChanged("Interval");
            }
        }

        /// <summary>
        /// Any int is accepted, for example 31 or 0. Nothing here checks the value against a
        /// calendar or against Schedule.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int DayOfMonth {
            get {
                return this.__DayOfMonth;
            }
            set {
                this.__DayOfMonth = value;
                this.__DayOfMonthSpecified = true;
                this.RaisePropertyChanged("DayOfMonth");
            }
        }

        /// <summary>
        /// The only member of this class without a Specified flag. Only a null value keeps it out
        /// of the XML.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string StartDate {
            get {
                return this.__StartDate;
            }
            set {
                this.__StartDate = value;
                this.RaisePropertyChanged("StartDate");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public double Amount {
            get {
                return this.__Amount;
            }
            set {
                this.__Amount = value;
                this.__AmountSpecified = true;
                this.RaisePropertyChanged("Amount");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int TimesToProcess {
            get {
                return this.__TimesToProcess;
            }
            set {
                this.__TimesToProcess = value;
                this.__TimesToProcessSpecified = true;
                this.RaisePropertyChanged("TimesToProcess");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public NonBusinessDayType NonBusinessDay {
            get {
                return this.__NonBusinessDay;
            }
            set {
                this.__NonBusinessDay = value;
                this.__NonBusinessDaySpecified = true;
                this.RaisePropertyChanged("NonBusinessDay");
            }
        }

        /// <summary>
        /// All six flags start true. An untouched RecurringType therefore writes Interval,
        /// DayOfMonth, Amount and TimesToProcess as 0, and writes Schedule and NonBusinessDay from
        /// whatever their fields hold.
        /// </summary>
        public RecurringType() {
            this.__ScheduleSpecified = true;
            this.__IntervalSpecified = true;
            this.__DayOfMonthSpecified = true;
            this.__AmountSpecified = true;
            this.__TimesToProcessSpecified = true;
            this.__NonBusinessDaySpecified = true;
        }

        [field: System.NonSerializedAttribute()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        private void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// Pairs an identifier string with a service selector. Only Service has a Specified flag, so
    /// the GUID element is omitted only when its string is null.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "VaultStorageType")]
    public class VaultStorageType : object, System.ComponentModel.INotifyPropertyChanged {
        /// <summary>
        /// Stored as a string. No format check or conversion happens on set or during
        /// serialization.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "GUID", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __GUID;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "Service", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public VaultServiceType __Service;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __ServiceSpecified;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string GUID {
            get {
                return this.__GUID;
            }
            set {
                this.__GUID = value;
                this.RaisePropertyChanged("GUID");
            }
        }

        /// <summary>
        /// Assigning Service sets __ServiceSpecified again, so clearing the flag must come after
        /// the last assignment.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public VaultServiceType Service {
            get {
                return this.__Service;
            }
            set {
                this.__Service = value;
                this.__ServiceSpecified = true;
                this.RaisePropertyChanged("Service");
            }
        }

        /// <summary>
        /// Service starts as specified, so a new instance writes a Service element holding the
        /// field's default value before any value is chosen.
        /// </summary>
        public VaultStorageType() {
            this.__ServiceSpecified = true;
        }

        [field: System.NonSerializedAttribute()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        private void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// Holds a single string. The setter stores any text without checking its scheme or form.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "PostbackType")]
    public class PostbackType : object, System.ComponentModel.INotifyPropertyChanged {
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "HttpsUrl", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __HttpsUrl;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string HttpsUrl {
            get {
                return this.__HttpsUrl;
            }
            set {
                this.__HttpsUrl = value;
                this.RaisePropertyChanged("HttpsUrl");
            }
        }

        /// <summary>
        /// An explicit public parameterless constructor, which XmlSerializer requires to create the
        /// object when reading.
        /// </summary>
        public PostbackType() {
        }

        [field: System.NonSerializedAttribute()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        private void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// Five amounts, each with a Specified flag, plus a verification string and a nested item list.
    /// No amount is derived from another or from the items, and the class does not check whether
    /// they agree.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "HealthcareType")]
    public class HealthcareType : object, System.ComponentModel.INotifyPropertyChanged {
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "HealthcareAmount", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "double")]
        public double __HealthcareAmount;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __HealthcareAmountSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "ClinicAmount", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "double")]
        public double __ClinicAmount;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __ClinicAmountSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "DentalAmount", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "double")]
        public double __DentalAmount;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __DentalAmountSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "VisionAmount", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "double")]
        public double __VisionAmount;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __VisionAmountSpecified;

        /// <summary>
        /// ElementName sets the XML name separately from the member name. Renaming the member keeps
        /// the output the same as long as this string is left alone.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "PerscriptionAmount", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "double")]
        public double __PerscriptionAmount;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __PerscriptionAmountSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "IIASVerification", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __IIASVerification;

        /// <summary>
        /// Type names the wrapper class, so this produces one HealthcareItems element containing
        /// repeated HealthcareItemType elements. There is no Specified flag, so a null field leaves
        /// the element out.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(ArrayOfHealthcareItemType), ElementName = "HealthcareItems", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public ArrayOfHealthcareItemType __HealthcareItems;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public double HealthcareAmount {
            get {
                return this.__HealthcareAmount;
            }
            set {
                this.__HealthcareAmount = value;
                this.__HealthcareAmountSpecified = true;
                this.RaisePropertyChanged("HealthcareAmount");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public double ClinicAmount {
            get {
                return this.__ClinicAmount;
            }
            set {
                this.__ClinicAmount = value;
                this.__ClinicAmountSpecified = true;
                this.RaisePropertyChanged("ClinicAmount");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public double DentalAmount {
            get {
                return this.__DentalAmount;
            }
            set {
                this.__DentalAmount = value;
                this.__DentalAmountSpecified = true;
                this.RaisePropertyChanged("DentalAmount");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public double VisionAmount {
            get {
                return this.__VisionAmount;
            }
            set {
                this.__VisionAmount = value;
                this.__VisionAmountSpecified = true;
                this.RaisePropertyChanged("VisionAmount");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public double PerscriptionAmount {
            get {
                return this.__PerscriptionAmount;
            }
            set {
                this.__PerscriptionAmount = value;
                this.__PerscriptionAmountSpecified = true;
                this.RaisePropertyChanged("PerscriptionAmount");
            }
        }

        /// <summary>
        /// A string with no flag. Null omits it, and the text is not checked for allowed values.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string IIASVerification {
            get {
                return this.__IIASVerification;
            }
            set {
                this.__IIASVerification = value;
                this.RaisePropertyChanged("IIASVerification");
            }
        }

        /// <summary>
        /// Reading this property replaces a null field with an empty wrapper. Merely inspecting it,
        /// as in HealthcareItems.Count == 0, therefore makes an empty HealthcareItems element
        /// appear when serialized. Neither get nor set raises PropertyChanged.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ArrayOfHealthcareItemType HealthcareItems {
            get {
                if ((this.__HealthcareItems == null)) {
                    this.__HealthcareItems = new ArrayOfHealthcareItemType();
                }
                return this.__HealthcareItems;
            }
            set {
                this.__HealthcareItems = value;
            }
        }

        /// <summary>
        /// HealthcareItems is not created here. A new instance writes no HealthcareItems element
        /// until the property is read or assigned.
        /// </summary>
        public HealthcareType() {
            this.__HealthcareAmountSpecified = true;
            this.__ClinicAmountSpecified = true;
            this.__DentalAmountSpecified = true;
            this.__VisionAmountSpecified = true;
            this.__PerscriptionAmountSpecified = true;
        }

        [field: System.NonSerializedAttribute()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        private void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// Wraps a List so it can be serialized as a named type. Because the class does not implement
    /// IEnumerable, XmlSerializer treats it as an ordinary class and writes the list field. C#
    /// foreach still works through the public GetEnumerator method.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "ArrayOfHealthcareItemType")]
    public class ArrayOfHealthcareItemType : object, System.ComponentModel.INotifyPropertyChanged {
        /// <summary>
        /// XmlElement on a List, rather than XmlArray, writes each entry directly as a
        /// HealthcareItemType element with no extra container. IsNullable true writes a null entry
        /// as an element marked xsi:nil instead of dropping it, so entry positions survive a round
        /// trip.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(HealthcareItemType), ElementName = "HealthcareItemType", IsNullable = true, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public System.Collections.Generic.List<HealthcareItemType> __HealthcareItemType;

        /// <summary>
        /// DispId -4 is the COM enumerator id, which lets COM clients enumerate the wrapper. The
        /// enumerator is non-generic, so foreach yields object unless the loop variable is typed,
        /// which adds a cast per item.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(-4)]
        public System.Collections.IEnumerator GetEnumerator() {
            return ((System.Collections.IEnumerator)(this.HealthcareItemType.GetEnumerator()));
        }

        /// <summary>
        /// Goes through the property, so the first Add creates the list. A null item is accepted
        /// and stored.
        /// </summary>
        public void Add(HealthcareItemType obj) {
            this.HealthcareItemType.Add(obj);
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public HealthcareItemType this[int index] {
            get {
                return this.HealthcareItemType[index];
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int Count {
            get {
                return this.HealthcareItemType.Count;
            }
        }

        /// <summary>
        /// Empties the list but keeps the list object, so the wrapper still serializes as an empty
        /// element.
        /// </summary>
        public void Clear() {
            this.HealthcareItemType.Clear();
        }

        /// <summary>
        /// Looks up the item at index, then removes by value, which deletes the first matching
        /// entry. HealthcareItemType compares by reference, so with the same instance at positions
        /// 0 and 2, Remove(2) returns it but removes position 0 and keeps the later copy.
        /// </summary>
        public HealthcareItemType Remove(int index) {
            HealthcareItemType obj = this.HealthcareItemType[index];
            this.HealthcareItemType.Remove(obj);
            return obj;
        }

        /// <summary>
        /// Returns false without throwing when the item is absent. Only the first occurrence is
        /// removed.
        /// </summary>
        public bool Remove(HealthcareItemType obj) {
            return this.HealthcareItemType.Remove(obj);
        }

        /// <summary>
        /// Exposes the live list, so callers can insert or replace entries directly. Assigning null
        /// is allowed, and the next read creates a fresh empty list.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public System.Collections.Generic.List<HealthcareItemType> HealthcareItemType {
            get {
                if ((this.__HealthcareItemType == null)) {
                    this.__HealthcareItemType = new System.Collections.Generic.List<HealthcareItemType>();
                }
                return this.__HealthcareItemType;
            }
            set {
                this.__HealthcareItemType = value;
            }
        }

        /// <summary>
        /// The list is not created here. It appears on first use through any member that reads the
        /// HealthcareItemType property.
        /// </summary>
        public ArrayOfHealthcareItemType() {
        }

        [field: System.NonSerializedAttribute()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        private void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// One item with quantity, description and price. No total is stored or computed, so a product
    /// such as 2 × 4.75 = 9.50 is left to callers.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "HealthcareItemType")]
    public class HealthcareItemType : object, System.ComponentModel.INotifyPropertyChanged {
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "Quantity", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "int")]
        public int __Quantity;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __QuantitySpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "Description", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __Description;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "Price", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "double")]
        public double __Price;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __PriceSpecified;

        /// <summary>
        /// As elsewhere, assigning Quantity sets its flag, so an explicit 0 is written even if the
        /// flag was cleared before.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int Quantity {
            get {
                return this.__Quantity;
            }
            set {
                this.__Quantity = value;
                this.__QuantitySpecified = true;
                this.RaisePropertyChanged("Quantity");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string Description {
            get {
                return this.__Description;
            }
            set {
                this.__Description = value;
                this.RaisePropertyChanged("Description");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public double Price {
            get {
                return this.__Price;
            }
            set {
                this.__Price = value;
                this.__PriceSpecified = true;
                this.RaisePropertyChanged("Price");
            }
        }

        /// <summary>
        /// Quantity and Price start specified. An item given only a Description still writes
        /// Quantity and Price elements containing 0.
        /// </summary>
        public HealthcareItemType() {
            this.__QuantitySpecified = true;
            this.__PriceSpecified = true;
        }

        [field: System.NonSerializedAttribute()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        private void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// A batch summary. Merchant is created on first read, while BatchPayment, like the numeric
    /// fields, is controlled by a Specified flag that starts true.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "BatchType")]
    public class BatchType : object, System.ComponentModel.INotifyPropertyChanged {
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(MerchantType), ElementName = "Merchant", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public MerchantType __Merchant;

        /// <summary>
        /// Stored as given. Net and Count are not derived from any list of transactions in this
        /// class.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "Net", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "double")]
        public double __Net;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __NetSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "Count", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "int")]
        public int __Count;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __CountSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "BatchPayment", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public BatchPaymentType __BatchPayment;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __BatchPaymentSpecified;

        /// <summary>
        /// Reading creates an empty MerchantType when the field is null, after which the element is
        /// always written. To leave Merchant out, assign null and do not read the property before
        /// serializing. Unlike the scalar setters, this setter raises no PropertyChanged.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public MerchantType Merchant {
            get {
                if ((this.__Merchant == null)) {
                    this.__Merchant = new MerchantType();
                }
                return this.__Merchant;
            }
            set {
                this.__Merchant = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public double Net {
            get {
                return this.__Net;
            }
            set {
                this.__Net = value;
                this.__NetSpecified = true;
                this.RaisePropertyChanged("Net");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int Count {
            get {
                return this.__Count;
            }
            set {
                this.__Count = value;
                this.__CountSpecified = true;
                this.RaisePropertyChanged("Count");
            }
        }

        /// <summary>
        /// Unlike Merchant, reading never creates a value. The getter returns the field as it is.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public BatchPaymentType BatchPayment {
            get {
                return this.__BatchPayment;
            }
            set {
                this.__BatchPayment = value;
                this.__BatchPaymentSpecified = true;
                this.RaisePropertyChanged("BatchPayment");
            }
        }

        /// <summary>
        /// Net, Count and BatchPayment start specified, so an empty batch writes Net and Count as 0
        /// along with BatchPayment's field value.
        /// </summary>
        public BatchType() {
            this.__NetSpecified = true;
            this.__CountSpecified = true;
            this.__BatchPaymentSpecified = true;
        }

        [field: System.NonSerializedAttribute()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        private void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// The same wrapper pattern as ArrayOfHealthcareItemType, holding status queries. It serializes
    /// as one element with repeated TransactionStatusQueryType children.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "ArrayOfTransactionStatusQueryType")]
    public class ArrayOfTransactionStatusQueryType : object, System.ComponentModel.INotifyPropertyChanged {
        /// <summary>
        /// A null entry is written as an element marked xsi:nil, so it keeps its position instead
        /// of being skipped.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(TransactionStatusQueryType), ElementName = "TransactionStatusQueryType", IsNullable = true, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public System.Collections.Generic.List<TransactionStatusQueryType> __TransactionStatusQueryType;

        [System.Runtime.InteropServices.DispIdAttribute(-4)]
        public System.Collections.IEnumerator GetEnumerator() {
            // Enumerates the live list. Adding or removing entries during a foreach makes the list
            // enumerator throw InvalidOperationException on its next step.
            return ((System.Collections.IEnumerator)(this.TransactionStatusQueryType.GetEnumerator()));
        }

        /// <summary>
        /// The first call creates the list through the property getter. Duplicate and null entries
        /// are both stored.
        /// </summary>
        public void Add(TransactionStatusQueryType obj) {
            this.TransactionStatusQueryType.Add(obj);
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public TransactionStatusQueryType this[int index] {
            get {
                return this.TransactionStatusQueryType[index];
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int Count {
            get {
                return this.TransactionStatusQueryType.Count;
            }
        }

        public void Clear() {
            this.TransactionStatusQueryType.Clear();
        }

        /// <summary>
        /// Removal is by value after the lookup. TransactionStatusQueryType compares by reference,
        /// so if the same instance sits earlier in the list, that earlier position is the one
        /// removed. An out-of-range index throws before anything changes.
        /// </summary>
        public TransactionStatusQueryType Remove(int index) {
            TransactionStatusQueryType obj = this.TransactionStatusQueryType[index];
            this.TransactionStatusQueryType.Remove(obj);
            return obj;
        }

        public bool Remove(TransactionStatusQueryType obj) {
            return this.TransactionStatusQueryType.Remove(obj);
        }

        /// <summary>
        /// Returns the backing list itself, so changes made through it are what gets serialized.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public System.Collections.Generic.List<TransactionStatusQueryType> TransactionStatusQueryType {
            get {
                if ((this.__TransactionStatusQueryType == null)) {
                    this.__TransactionStatusQueryType = new System.Collections.Generic.List<TransactionStatusQueryType>();
                }
                return this.__TransactionStatusQueryType;
            }
            set {
                this.__TransactionStatusQueryType = value;
            }
        }

        /// <summary>
        /// Creates nothing up front. The list exists only after the first member call that reads
        /// the property.
        /// </summary>
        public ArrayOfTransactionStatusQueryType() {
        }

        [field: System.NonSerializedAttribute()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        private void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// Pairs a merchant with a transaction id string. There are no Specified flags, so omission
    /// depends only on null fields.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "TransactionStatusQueryType")]
    public class TransactionStatusQueryType : object, System.ComponentModel.INotifyPropertyChanged {
        [System.Xml.Serialization.XmlElementAttribute(Type = typeof(MerchantType), ElementName = "Merchant", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public MerchantType __Merchant;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "TransactionID", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __TransactionID;

        /// <summary>
        /// The same on-read creation as BatchType.Merchant: once read, a Merchant element is always
        /// written, and the setter raises no PropertyChanged.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public MerchantType Merchant {
            get {
                if ((this.__Merchant == null)) {
                    this.__Merchant = new MerchantType();
                }
                return this.__Merchant;
            }
            set {
                this.__Merchant = value;
            }
        }

        /// <summary>
        /// Stored unchecked. An empty string is written as an empty element, while null leaves it
        /// out.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string TransactionID {
            get {
                return this.__TransactionID;
            }
            set {
                this.__TransactionID = value;
                this.RaisePropertyChanged("TransactionID");
            }
        }

        /// <summary>
        /// Merchant and TransactionID start null. Without a read of Merchant or an assignment, both
        /// elements are omitted.
        /// </summary>
        public TransactionStatusQueryType() {
        }

        [field: System.NonSerializedAttribute()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        private void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
}

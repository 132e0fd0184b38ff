/*
 * Describes, for XmlSerializer, a three-level XML shape: an outer object holding an XMLTransport
 * element, which holds one Prenote record, which in turn holds an ExtraneousData child. Each type
 * keeps its data in public double-underscore fields that carry the XML element names. Same-named
 * properties marked XmlIgnore give code access, create missing child objects on first read and,
 * for the scalar values of Prenote and ExtraneousData, raise PropertyChanged. Enum and numeric
 * values are paired with Specified flags that decide whether the serializer writes them. All four
 * types share the same lock-free PropertyChanged implementation, which is kept out of
 * serialization.
 */
using System.Xml.Serialization;

namespace CompanyPrenote
{
    /// <summary>
    /// Outermost object, whose only serialized member is the XMLTransport element, so the Prenote
    /// data is reached through XMLTransport and then Prenote.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "XMLTransport")]
    public class CompanyPrenote : object, System.ComponentModel.INotifyPropertyChanged
    {

        /// <summary>
        /// XmlSerializer reads and writes public fields, so the data lives here and the property
        /// below is XmlIgnore so the element is not written twice. With IsNullable false, a null
        /// value is left out of the output instead of being written as xsi:nil.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "XMLTransport", IsNullable = false)]
        public XMLTransportXMLTransport __XMLTransport;

        /// <summary>
        /// Any read, even a null check, swaps a null field for a new empty instance, so that
        /// element then appears on the next serialization. The setter can store null again and
        /// raises no change notification.
        /// </summary>
        [XmlIgnore]
        public XMLTransportXMLTransport XMLTransport
        {
            get
            {
                if ((__XMLTransport == null))
                {
                    __XMLTransport = new XMLTransportXMLTransport();
                }
                return __XMLTransport;
            }
            set
            {
                __XMLTransport = value;
            }
        }

        #region Property Changed

        /// <summary>
        /// Holds the combined subscriber delegate. NonSerialized keeps subscribers out of binary
        /// serialization of this Serializable type, and because the field is private XmlSerializer
        /// never sees it.
        /// </summary>
        [System.NonSerialized]
        private System.ComponentModel.PropertyChangedEventHandler propertyChangedField;
        
        /// <summary>
        /// Subscriptions change without a lock: each accessor builds a new delegate from a snapshot
        /// and publishes it only if no other thread has replaced the field in the meantime.
        /// </summary>
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged
        {
            add
            {
                // Snapshot of the current subscribers; it is null when nobody is subscribed, and
                // Delegate.Combine treats null as an empty list.
                System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
                System.ComponentModel.PropertyChangedEventHandler tmp;
                do
                {
                    tmp = handler;
                    // Delegates are immutable, so Combine returns a new one: with A subscribed and
                    // B being added, newValue is A+B while the field still holds A.
                    System.ComponentModel.PropertyChangedEventHandler newValue = ((System.ComponentModel.PropertyChangedEventHandler)(System.Delegate.Combine(tmp, value)));
                    // CompareExchange stores newValue only if the field still holds tmp, and it
                    // returns whatever it found. If another thread had switched the field to A+C,
                    // the returned value differs from tmp, so the loop runs again from A+C and
                    // ends with A+C+B. The loop test casts to object to compare references, not
                    // the delegate == operator, which compares invocation lists by content.
                    handler = System.Threading.Interlocked.CompareExchange(ref this.propertyChangedField, newValue, tmp);
                }
                while ((object)handler != (object)tmp);
            }
            remove
            {
                System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
                System.ComponentModel.PropertyChangedEventHandler tmp;
                do
                {
                    tmp = handler;
                    // Delegate.Remove takes out the last occurrence of the handler and returns
                    // null once nothing is left. Removing a handler that isn't subscribed returns
                    // the snapshot unchanged, so the exchange just writes back the same value.
                    System.ComponentModel.PropertyChangedEventHandler newValue = ((System.ComponentModel.PropertyChangedEventHandler)(System.Delegate.Remove(tmp, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.propertyChangedField, newValue, tmp);
                }
                while ((object)handler != (object)tmp);
            }
        }
        
        /// <summary>
        /// Calls subscribers synchronously on the calling thread. Reading the field once into a
        /// local means an unsubscribe on another thread between the null test and the call cannot
        /// leave a null to invoke.
        /// </summary>
        private void RaisePropertyChanged(string propertyName)
        {
            System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
            if ((handler != null))
            {
                handler(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }

        #endregion
    }

    /// <summary>
    /// Middle wrapper holding exactly one Prenote element, built the same way as CompanyPrenote.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "XMLTransportXMLTransport")]
    public class XMLTransportXMLTransport : object, System.ComponentModel.INotifyPropertyChanged
    {

        /// <summary>
        /// Omitted from output when null; the Prenote getter below fills it on first read.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "Prenote", IsNullable = false)]
        public Prenote __Prenote;

        [XmlIgnore]
        public Prenote Prenote
        {
            get
            {
                // Lazy creation means reading Prenote on a freshly deserialized object never
                // returns null, even if the input had no Prenote element.
                if ((__Prenote == null))
                {
                    __Prenote = new Prenote();
                }
                return __Prenote;
            }
            set
            {
                __Prenote = value;
            }
        }

        #region Property Changed

        /// <summary>
        /// Subscriber storage, excluded from serialization as in CompanyPrenote.
        /// </summary>
        [System.NonSerialized]
        private System.ComponentModel.PropertyChangedEventHandler propertyChangedField;
        
        /// <summary>
        /// Same compare-and-swap subscription loop as on CompanyPrenote.
        /// </summary>
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged
        {
            add
            {
                System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
                System.ComponentModel.PropertyChangedEventHandler tmp;
                do
                {
                    tmp = handler;
                    System.ComponentModel.PropertyChangedEventHandler newValue = ((System.ComponentModel.PropertyChangedEventHandler)(System.Delegate.Combine(tmp, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.propertyChangedField, newValue, tmp);
                }
                while ((object)handler != (object)tmp);
            }
            remove
            {
                System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
                System.ComponentModel.PropertyChangedEventHandler tmp;
                do
                {
                    tmp = handler;
                    System.ComponentModel.PropertyChangedEventHandler newValue = ((System.ComponentModel.PropertyChangedEventHandler)(System.Delegate.Remove(tmp, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.propertyChangedField, newValue, tmp);
                }
                while ((object)handler != (object)tmp);
            }
        }
        
        /// <summary>
        /// Same snapshot-then-invoke notification as on CompanyPrenote.
        /// </summary>
        private void RaisePropertyChanged(string propertyName)
        {
            System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
            if ((handler != null))
            {
                handler(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }

        #endregion
    }

    /// <summary>
    /// One record whose fields map one-to-one onto child elements of Prenote. Every value except
    /// RecordType, DataType and TransactionCode is kept as a plain string exactly as it appears in
    /// the XML, with no parsing or validation in this class.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "Prenote")]
    public class Prenote : object, System.ComponentModel.INotifyPropertyChanged
    {

        /// <summary>
        /// DataType "string" maps to xs:string. A null value is omitted, while an empty string is
        /// written as an empty element.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "CompanyCreditLimit", IsNullable = false, DataType = "string")]
        public string __CompanyCreditLimit;

        /// <summary>
        /// xs:byte is the signed 8-bit XML type, which matches the range of sbyte, -128 to 127. A
        /// value outside that range in incoming XML makes deserialization fail.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "RecordType", IsNullable = false, DataType = "byte")]
        public sbyte __RecordType;

        /// <summary>
        /// XmlSerializer pairs a bool named after a member plus "Specified" with that member. When
        /// the flag is false the element is not written, and on reading the flag is set true only
        /// if the element was present. A RecordType of 0 therefore can't be told apart from an
        /// absent one unless this flag is checked.
        /// </summary>
        [XmlIgnore]
        public bool __RecordTypeSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "RoutingNumber", IsNullable = false, DataType = "string")]
        public string __RoutingNumber;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "RoutingCheckDigit", IsNullable = false, DataType = "string")]
        public string __RoutingCheckDigit;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "IndividualAcctNumber", IsNullable = false, DataType = "string")]
        public string __IndividualAcctNumber;

        /// <summary>
        /// Written as the text of the PrenoteStatus member name, so incoming XML must use one of
        /// that enum's names or deserialization fails.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "DataType", IsNullable = false)]
        public PrenoteStatus __DataType;

        /// <summary>
        /// Decides whether DataType is written, in the same way as for RecordType.
        /// </summary>
        [XmlIgnore]
        public bool __DataTypeSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "RejectedReason", IsNullable = false, DataType = "string")]
        public string __RejectedReason;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "EffectiveDate", IsNullable = false, DataType = "string")]
        public string __EffectiveDate;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "Status", IsNullable = false, DataType = "string")]
        public string __Status;

        /// <summary>
        /// Nested element with its own fields. It is left out when null, but the ExtraneousData
        /// getter creates it on first read.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "ExtraneousData", IsNullable = false)]
        public ExtraneousData __ExtraneousData;

        /// <summary>
        /// Serialized like DataType, as the name of an ACHAccountType member.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "TransactionCode", IsNullable = false)]
        public ACHAccountType __TransactionCode;

        /// <summary>
        /// The constructor starts this flag at true, so TransactionCode is written even when it
        /// still holds the enum's default value, unless code clears the flag.
        /// </summary>
        [XmlIgnore]
        public bool __TransactionCodeSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "MasterGUID", IsNullable = false, DataType = "string")]
        public string __MasterGUID;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "TransactionGUID", IsNullable = false, DataType = "string")]
        public string __TransactionGUID;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "TransactionCenterGUID", IsNullable = false, DataType = "string")]
        public string __TransactionCenterGUID;

        [XmlIgnore]
        public string CompanyCreditLimit
        {
            get
            {
                return this.__CompanyCreditLimit;
            }
            set
            {
                // Stores the value and then notifies. There is no comparison with the old value,
                // so assigning the same value again still raises PropertyChanged.
                this.__CompanyCreditLimit = value;
                this.RaisePropertyChanged("CompanyCreditLimit");
            }
        }

        [XmlIgnore]
        public sbyte RecordType
        {
            get
            {
                return this.__RecordType;
            }
            set
            {
                this.__RecordType = value;
                // Setting through the property marks the value as present. Assigning __RecordType
                // directly does not, so a value set that way is dropped on serialization while the
                // flag stays false.
                this.__RecordTypeSpecified = true;
                this.RaisePropertyChanged("RecordType");
            }
        }

        [XmlIgnore]
        public string RoutingNumber
        {
            get
            {
                return this.__RoutingNumber;
            }
            set
            {
                this.__RoutingNumber = value;
                this.RaisePropertyChanged("RoutingNumber");
            }
        }

        [XmlIgnore]
        public string RoutingCheckDigit
        {
            get
            {
                return this.__RoutingCheckDigit;
            }
            set
            {
                this.__RoutingCheckDigit = value;
                this.RaisePropertyChanged("RoutingCheckDigit");
            }
        }

        [XmlIgnore]
        public string IndividualAcctNumber
        {
            get
            {
                return this.__IndividualAcctNumber;
            }
            set
            {
                this.__IndividualAcctNumber = value;
                this.RaisePropertyChanged("IndividualAcctNumber");
            }
        }

        [XmlIgnore]
        public PrenoteStatus DataType
        {
            get
            {
                return this.__DataType;
            }
            set
            {
                this.__DataType = value;
                // As with RecordType, the flag makes DataType appear in output from its first
                // assignment through this property.
                this.__DataTypeSpecified = true;
                this.RaisePropertyChanged("DataType");
            }
        }

        [XmlIgnore]
        public string RejectedReason
        {
            get
            {
                return this.__RejectedReason;
            }
            set
            {
                this.__RejectedReason = value;
                this.RaisePropertyChanged("RejectedReason");
            }
        }

        [XmlIgnore]
        public string EffectiveDate
        {
            get
            {
                return this.__EffectiveDate;
            }
            set
            {
                this.__EffectiveDate = value;
                this.RaisePropertyChanged("EffectiveDate");
            }
        }

        [XmlIgnore]
        public string Status
        {
            get
            {
                return this.__Status;
            }
            set
            {
                this.__Status = value;
                this.RaisePropertyChanged("Status");
            }
        }

        [XmlIgnore]
        public ExtraneousData ExtraneousData
        {
            get
            {
                // Creates the child on first read. Replacing it through the setter raises no
                // PropertyChanged.
                if ((__ExtraneousData == null))
                {
                    __ExtraneousData = new ExtraneousData();
                }
                return __ExtraneousData;
            }
            set
            {
                __ExtraneousData = value;
            }
        }

        [XmlIgnore]
        public ACHAccountType TransactionCode
        {
            get
            {
                return this.__TransactionCode;
            }
            set
            {
                this.__TransactionCode = value;
                // Sets again the flag that the constructor already set, which matters only if code
                // cleared it in between.
                this.__TransactionCodeSpecified = true;
                this.RaisePropertyChanged("TransactionCode");
            }
        }

        [XmlIgnore]
        public string MasterGUID
        {
            get
            {
                return this.__MasterGUID;
            }
            set
            {
                this.__MasterGUID = value;
                this.RaisePropertyChanged("MasterGUID");
            }
        }

        [XmlIgnore]
        public string TransactionGUID
        {
            get
            {
                return this.__TransactionGUID;
            }
            set
            {
                this.__TransactionGUID = value;
                this.RaisePropertyChanged("TransactionGUID");
            }
        }

        [XmlIgnore]
        public string TransactionCenterGUID
        {
            get
            {
                return this.__TransactionCenterGUID;
            }
            set
            {
                this.__TransactionCenterGUID = value;
                this.RaisePropertyChanged("TransactionCenterGUID");
            }
        }

        /// <summary>
        /// Sets Status and the three GUID strings to empty so they serialize as empty elements
        /// instead of being omitted. It goes through the setters, which raise PropertyChanged, but
        /// no handler can be attached yet. The other strings stay null and are left out of output,
        /// and the RecordType and DataType flags start false.
        /// </summary>
        public Prenote()
        {
            this.Status = string.Empty;
            this.__TransactionCodeSpecified = true;
            this.MasterGUID = string.Empty;
            this.TransactionGUID = string.Empty;
            this.TransactionCenterGUID = string.Empty;
        }

        #region Property Changed

        /// <summary>
        /// Subscriber storage, excluded from serialization as in the wrapper types.
        /// </summary>
        [System.NonSerialized]
        private System.ComponentModel.PropertyChangedEventHandler propertyChangedField;
        
        /// <summary>
        /// Same lock-free subscription loop as on CompanyPrenote. Handlers attached here see every
        /// change made through the scalar property setters above.
        /// </summary>
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged
        {
            add
            {
                System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
                System.ComponentModel.PropertyChangedEventHandler tmp;
                do
                {
                    tmp = handler;
                    System.ComponentModel.PropertyChangedEventHandler newValue = ((System.ComponentModel.PropertyChangedEventHandler)(System.Delegate.Combine(tmp, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.propertyChangedField, newValue, tmp);
                }
                while ((object)handler != (object)tmp);
            }
            remove
            {
                System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
                System.ComponentModel.PropertyChangedEventHandler tmp;
                do
                {
                    tmp = handler;
                    System.ComponentModel.PropertyChangedEventHandler newValue = ((System.ComponentModel.PropertyChangedEventHandler)(System.Delegate.Remove(tmp, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.propertyChangedField, newValue, tmp);
                }
                while ((object)handler != (object)tmp);
            }
        }
        
        /// <summary>
        /// Called by every scalar setter with the property name as a literal string, so renaming a
        /// property also means changing the string it passes.
        /// </summary>
        private void RaisePropertyChanged(string propertyName)
        {
            System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
            if ((handler != null))
            {
                handler(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }

        #endregion
    }

    /// <summary>
    /// Holds one Name element. A null Name gives an empty ExtraneousData element when the parent
    /// writes it.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "ExtraneousData")]
    public class ExtraneousData : object, System.ComponentModel.INotifyPropertyChanged
    {

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "Name", IsNullable = false, DataType = "string")]
        public string __Name;

        [XmlIgnore]
        public string Name
        {
            get
            {
                return this.__Name;
            }
            set
            {
                // Notifies with the name "Name" after storing, with no check for an unchanged
                // value.
                this.__Name = value;
                this.RaisePropertyChanged("Name");
            }
        }

        #region Property Changed

        /// <summary>
        /// Subscriber storage, excluded from serialization.
        /// </summary>
        [System.NonSerialized]
        private System.ComponentModel.PropertyChangedEventHandler propertyChangedField;
        
        /// <summary>
        /// Same compare-and-swap subscription loop as the other types in this namespace.
        /// </summary>
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged
        {
            add
            {
                System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
                System.ComponentModel.PropertyChangedEventHandler tmp;
                do
                {
                    tmp = handler;
                    System.ComponentModel.PropertyChangedEventHandler newValue = ((System.ComponentModel.PropertyChangedEventHandler)(System.Delegate.Combine(tmp, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.propertyChangedField, newValue, tmp);
                }
                while ((object)handler != (object)tmp);
            }
            remove
            {
                System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
                System.ComponentModel.PropertyChangedEventHandler tmp;
                do
                {
                    tmp = handler;
                    System.ComponentModel.PropertyChangedEventHandler newValue = ((System.ComponentModel.PropertyChangedEventHandler)(System.Delegate.Remove(tmp, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.propertyChangedField, newValue, tmp);
                }
                while ((object)handler != (object)tmp);
            }
        }
        
        /// <summary>
        /// Snapshot-then-invoke notification, the same as on Prenote.
        /// </summary>
        private void RaisePropertyChanged(string propertyName)
        {
            System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
            if ((handler != null))
            {
                handler(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }

        #endregion
    }
}

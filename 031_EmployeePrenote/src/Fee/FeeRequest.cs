/*
 * Describes a fee response whose XML type name is XMLTransport: a FeeResponse that holds one Fee,
 * whose amount, description, effective date and transaction GUID are all strings. FeeResponse
 * creates its Fee on first read. Fee's setters store values in the double-underscore fields that
 * XmlSerializer maps and raise PropertyChanged for each change.
 */
#pragma warning disable 1591

namespace Fee
{
    using System.Xml.Serialization;


    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="XMLTransport")]
    public class FeeResponse : object, System.ComponentModel.INotifyPropertyChanged {
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Type=typeof(Fee), ElementName="Fee", IsNullable=false)]
        public Fee __Fee;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public Fee Fee {
            get {
                // Reading Fee never yields null; the first read stores a new Fee, so a serialized
                // FeeResponse then contains a Fee element even if nothing was assigned.
                if (this.__Fee == null) {
                    this.__Fee = new Fee();
                }
                return this.__Fee;
            }
            // The setter accepts null and raises no PropertyChanged; after null is assigned, the
            // next read creates a new, empty Fee.
            set {
                this.__Fee = value;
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

    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="Fee")]
    public class Fee : object, System.ComponentModel.INotifyPropertyChanged {
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Amount", IsNullable=false, DataType="string")]
        public string __Amount;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Description", IsNullable=false, DataType="string")]
        public string __Description;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="EffectiveDate", IsNullable=false, DataType="string")]
        public string __EffectiveDate;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="TransactionGUID", IsNullable=false, DataType="string")]
        public string __TransactionGUID;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string Amount {
            get {
                // Amount is text here, unlike Prenote's float Amount; nothing is parsed, so a
                // value such as "12.50" keeps its exact digits.
                return this.__Amount;
            }
            set {
                this.__Amount = value;
                this.RaisePropertyChanged("Amount");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string Description {
            get {
                return this.__Description;
            }
            set {
                this.__Description = value;
                this.RaisePropertyChanged("Description");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string EffectiveDate {
            get { return this.__EffectiveDate; }
            set
            {
                // The effective date is free text with no format check, passed through to XML
                // unchanged.
                this.__EffectiveDate = value;
                this.RaisePropertyChanged("EffectiveDate");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string TransactionGUID {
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

        /// <remarks/>
        public Fee() {
            // Only TransactionGUID gets a default; Amount, Description and EffectiveDate stay null
            // and, since IsNullable is false, are left out of the XML until set.
            this.TransactionGUID = string.Empty;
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
#pragma warning restore 1591

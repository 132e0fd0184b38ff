/*
 * Models an XML document whose root element is ROOT and holds one Update element carrying a
 * transaction GUID and a SyncedWithPWA value, both as strings. Status creates its Update lazily on
 * first read. Update's setters write the XmlSerializer-mapped fields and raise PropertyChanged.
 */
#pragma warning disable 1591

namespace Status
{
    using System.Xml.Serialization;


    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlRootAttribute(ElementName="ROOT", IsNullable=false)]
    public class Status : object, System.ComponentModel.INotifyPropertyChanged {
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Type=typeof(Update), ElementName="Update", IsNullable=false)]
        public Update __Update;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public Update Update {
            get {
                // The first read creates an Update, so callers can set Update.TransactionGUID
                // without a null check; a document loaded without an Update element also gets one
                // here when the property is read.
                if (this.__Update == null)
                {
                    this.__Update = new Update();
                }
                return this.__Update;
            }
            set {
                // Assigning null is allowed and raises no event; the next read replaces it with a
                // new Update whose strings are empty.
                this.__Update = value;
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
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="Update")]
    public class Update : object, System.ComponentModel.INotifyPropertyChanged { 
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="TransactionGUID", IsNullable=false, DataType="string")]
        public string __TransactionGUID;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="SyncedWithPWA", IsNullable=false, DataType="string")]
        public string __SyncedWithPWA;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string TransactionGUID {
            get {
                return this.__TransactionGUID;
            }
            set {
                this.__TransactionGUID = value;
                this.RaisePropertyChanged("TransactionGUID");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnore()]
        public string SyncedWithPWA {
            get {
                // SyncedWithPWA is a string, not a bool; whatever text is set, such as "true" or
                // "1", is written unchanged.
                return this.__SyncedWithPWA;
            }
            set {
                this.__SyncedWithPWA = value;
                this.RaisePropertyChanged("SyncedWithPWA");
            }
        }

        /// <remarks/>
        public Update() {
            // Both strings start empty, so a new Update writes both elements as empty instead of
            // omitting them.
            this.TransactionGUID = string.Empty;
            this.SyncedWithPWA = string.Empty;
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

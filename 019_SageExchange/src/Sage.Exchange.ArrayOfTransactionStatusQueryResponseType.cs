/*
 * Collects TransactionStatusQueryResponseType entries in a list that XmlSerializer emits as a run
 * of TransactionStatusQueryResponseType elements under one
 * ArrayOfTransactionStatusQueryResponseType element. The class also gives callers list-style
 * access, through an indexer, Count, Add, Clear and two Remove overloads. Each of these reads the
 * TransactionStatusQueryResponseType property, which creates the list on first use, so no member
 * ever works on a null list.
 */
namespace Sage.Exchange {
    using System.Xml.Serialization;

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="ArrayOfTransactionStatusQueryResponseType")]
    public class ArrayOfTransactionStatusQueryResponseType : object, System.ComponentModel.INotifyPropertyChanged {
        
        /// <summary>
        /// Serialized without a wrapper because it is a list under XmlElement. Null entries survive
        /// a round trip as xsi:nil elements, because IsNullable is true.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(Type=typeof(TransactionStatusQueryResponseType), ElementName="TransactionStatusQueryResponseType", IsNullable=true, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public System.Collections.Generic.List<TransactionStatusQueryResponseType> __TransactionStatusQueryResponseType;
        
        [System.Runtime.InteropServices.DispIdAttribute(-4)]
        public System.Collections.IEnumerator GetEnumerator() {
            return this.TransactionStatusQueryResponseType.GetEnumerator();
        }
        
        public void Add(TransactionStatusQueryResponseType obj) {
            this.TransactionStatusQueryResponseType.Add(obj);
        }
        
        /// <summary>
        /// XmlIgnore keeps the indexer and Count out of the XML, so only the list field is written.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public TransactionStatusQueryResponseType this[int index] {
            get {
                return this.TransactionStatusQueryResponseType[index];
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int Count {
            get {
                return this.TransactionStatusQueryResponseType.Count;
            }
        }
        
        public void Clear() {
            this.TransactionStatusQueryResponseType.Clear();
        }
        
        /// <summary>
        /// Reading through the indexer first means an out-of-range index throws
        /// ArgumentOutOfRangeException with the list untouched. The entry found is then removed
        /// with List.Remove and handed back.
        /// </summary>
        public TransactionStatusQueryResponseType Remove(int index) {
            TransactionStatusQueryResponseType value = this[index];
            this.TransactionStatusQueryResponseType.Remove(value);
            return value;
        }

        /// <summary>
        /// Gives false and changes nothing when the entry is absent; List.Remove compares with the
        /// entry's Equals.
        /// </summary>
        public bool Remove(TransactionStatusQueryResponseType obj) {
            return this.TransactionStatusQueryResponseType.Remove(obj);
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public System.Collections.Generic.List<TransactionStatusQueryResponseType> TransactionStatusQueryResponseType {
            get {
                // Creating the list here rather than in a constructor also covers a null assigned
                // through the setter. Example: after TransactionStatusQueryResponseType = null,
                // Count still returns 0.
                if ((this.__TransactionStatusQueryResponseType == null)) {
                    this.__TransactionStatusQueryResponseType = new System.Collections.Generic.List<TransactionStatusQueryResponseType>();
                }
                return this.__TransactionStatusQueryResponseType;
            }
            set {
                this.__TransactionStatusQueryResponseType = value;
            }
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

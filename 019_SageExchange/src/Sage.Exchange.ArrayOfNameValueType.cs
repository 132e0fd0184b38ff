/*
 * Holds a list of NameValueType pairs for XmlSerializer, which writes each pair as a repeated
 * NameValueType element directly under the ArrayOfNameValueType element. Add, the indexer, Count,
 * Clear and both Remove overloads all go through the NameValueType property, and that property
 * builds an empty list the first time it finds none.
 */
namespace Sage.Exchange {
    using System.Xml.Serialization;
    
    
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="ArrayOfNameValueType")]
    public class ArrayOfNameValueType : object, System.ComponentModel.INotifyPropertyChanged {
        
        /// <summary>
        /// The only serialized member. Because it is a list marked XmlElement, there is no extra
        /// wrapper element, and a null entry is written with xsi:nil since IsNullable is true.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(Type=typeof(NameValueType), ElementName="NameValueType", IsNullable=true, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public System.Collections.Generic.List<NameValueType> __NameValueType;
        
        [System.Runtime.InteropServices.DispIdAttribute(-4)]
        public System.Collections.IEnumerator GetEnumerator() {
            return this.NameValueType.GetEnumerator();
        }
        
        public void Add(NameValueType obj) {
            this.NameValueType.Add(obj);
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public NameValueType this[int index] {
            get {
                return this.NameValueType[index];
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int Count {
            get {
                return this.NameValueType.Count;
            }
        }
        
        public void Clear() {
            this.NameValueType.Clear();
        }
        
        /// <summary>
        /// The indexer throws ArgumentOutOfRangeException for a bad index before the list is
        /// touched. Removal is then done by value through List.Remove, and the looked-up pair is
        /// returned to the caller.
        /// </summary>
        public NameValueType Remove(int index) {
            NameValueType value = this[index];
            this.NameValueType.Remove(value);
            return value;
        }

        /// <summary>
        /// Returns false, leaving the list as it was, when the pair is not found; matching uses the
        /// pair's Equals.
        /// </summary>
        public bool Remove(NameValueType obj) {
            return this.NameValueType.Remove(obj);
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public System.Collections.Generic.List<NameValueType> NameValueType {
            get {
                // Lazy creation means a freshly built object, or one whose list was set to null,
                // still answers Count as 0 and accepts Add.
                if ((this.__NameValueType == null)) {
                    this.__NameValueType = new System.Collections.Generic.List<NameValueType>();
                }
                return this.__NameValueType;
            }
            set {
                this.__NameValueType = value;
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

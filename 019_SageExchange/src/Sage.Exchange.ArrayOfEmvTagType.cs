/*
 * Wraps a list of EmvTagType items so XmlSerializer writes them as repeated EmvTagType child
 * elements inside one ArrayOfEmvTagType element, while code can add, index, count and remove items
 * as with a small list. Every member goes through the EmvTagType property, which creates the
 * backing list on first read, so callers never get a null list.
 */
namespace Sage.Exchange {
    using System.Xml.Serialization;
    
    
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="ArrayOfEmvTagType")]
    public class ArrayOfEmvTagType : object, System.ComponentModel.INotifyPropertyChanged {
        
        /// <summary>
        /// Public so XmlSerializer can reach it. An XmlElement attribute on a list gives unwrapped
        /// repeated elements, and IsNullable=true writes a null item as an element marked xsi:nil
        /// instead of dropping it.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(Type=typeof(EmvTagType), ElementName="EmvTagType", IsNullable=true, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public System.Collections.Generic.List<EmvTagType> __EmvTagType;
        
        [System.Runtime.InteropServices.DispIdAttribute(-4)]
        public System.Collections.IEnumerator GetEnumerator() {
            return this.EmvTagType.GetEnumerator();
        }
        
        public void Add(EmvTagType obj) {
            this.EmvTagType.Add(obj);
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public EmvTagType this[int index] {
            get {
                return this.EmvTagType[index];
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int Count {
            get {
                return this.EmvTagType.Count;
            }
        }
        
        public void Clear() {
            this.EmvTagType.Clear();
        }
        
        /// <summary>
        /// Looks the item up through the indexer, so an index outside 0..Count-1 throws
        /// ArgumentOutOfRangeException before anything changes. The item is then removed by value
        /// with List.Remove and returned.
        /// </summary>
        public EmvTagType Remove(int index) {
            EmvTagType value = this[index];
            this.EmvTagType.Remove(value);
            return value;
        }

        public bool Remove(EmvTagType obj) {
            return this.EmvTagType.Remove(obj);
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public System.Collections.Generic.List<EmvTagType> EmvTagType {
            get {
                // A null list, whether from construction or from assigning null to the setter, is
                // replaced here by an empty one, so Count reads 0 instead of throwing.
                if ((this.__EmvTagType == null)) {
                    this.__EmvTagType = new System.Collections.Generic.List<EmvTagType>();
                }
                return this.__EmvTagType;
            }
            set {
                this.__EmvTagType = value;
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

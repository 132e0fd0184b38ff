/*
 * Stores one name and value pair as two strings, which XmlSerializer writes from the public
 * double-underscore fields as qualified Name and Value elements. Code goes through the properties,
 * which set the field and then notify listeners through PropertyChanged.
 */
namespace Sage.Exchange {
    using System.Xml.Serialization;
    
    
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="NameValueType")]
    public class NameValueType : object, System.ComponentModel.INotifyPropertyChanged {
        
        /// <summary>
        /// A null Name is not written at all, since IsNullable is false and strings carry no
        /// Specified flag.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Name", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __Name;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="Value", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __Value;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string Name {
            get {
                return this.__Name;
            }
            set {
                // The event comes after the assignment, so listeners reading Name see the new
                // text; no equality check is made, so every assignment notifies.
                this.__Name = value;
                RaisePropertyChanged("Name");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string Value {
            get {
                return this.__Value;
            }
            set {
                this.__Value = value;
                RaisePropertyChanged("@Value");
            }
        }
        
        /// <summary>
        /// NonSerialized on the backing field keeps subscribers out of binary serialization of the
        /// pair.
        /// </summary>
        [field: System.NonSerializedAttribute()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        private void RaisePropertyChanged(string propertyName) {
            // Taking a local copy first means the null check and the call use the same delegate,
            // even if handlers change on another thread.
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
}

/*
 * Represents one EMV tag as a Tag string and a Value string, each serialized from its public
 * double-underscore field as a qualified element of the same name. The properties wrap those
 * fields and raise PropertyChanged after every assignment.
 */
namespace Sage.Exchange {
    using System.Xml.Serialization;
    
    
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="EmvTagType")]
    public class EmvTagType : object, System.ComponentModel.INotifyPropertyChanged {
        
        /// <summary>
        /// There is no Specified flag for strings: with IsNullable false, a null Tag is omitted
        /// from the XML rather than written as nil.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Tag", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __Tag;
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Value", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __Value;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string Tag {
            get {
                return this.__Tag;
            }
            set {
                // The field is stored before the event fires, so a handler reading Tag gets the
                // new value; the event also fires when the value is unchanged.
                this.__Tag = value;
                RaisePropertyChanged("Tag");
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
        
        [field: System.NonSerializedAttribute()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        private void RaisePropertyChanged(string propertyName) {
            // The local copy of the delegate stops a handler that unsubscribes on another thread,
            // between the check and the call, from causing a null invocation.
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
}

/*
 * Describes a receipt by ID, receipt type ID and language strings, plus ReceiptData, a list of
 * name-value pairs held in an ArrayOfNameValueType. XmlSerializer works only on the public
 * double-underscore fields. The string properties update those fields and raise PropertyChanged,
 * while ReceiptData is created empty on first read so pairs can be added directly.
 */
namespace Sage.Exchange {
    using System.Xml.Serialization;
    
    
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="ReceiptType")]
    public class ReceiptType : object, System.ComponentModel.INotifyPropertyChanged {
        
        /// <summary>
        /// Each string field uses IsNullable false, so a null one is simply omitted from the XML.
        /// None of them has a Specified flag.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="ReceiptID", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __ReceiptID;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="ReceiptTypeID", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __ReceiptTypeID;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="Language", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __Language;
        
        /// <summary>
        /// Written as a ReceiptData element whose children are the repeated NameValueType elements
        /// of the array. Left out while the field is null.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(Type=typeof(ArrayOfNameValueType), ElementName="ReceiptData", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public ArrayOfNameValueType __ReceiptData;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string ReceiptID {
            get {
                return this.__ReceiptID;
            }
            set {
                this.__ReceiptID = value;
                RaisePropertyChanged("ReceiptID");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string ReceiptTypeID {
            get {
                return this.__ReceiptTypeID;
            }
            set {
                // The field is set before notifying, so listeners see the new ID; assigning the
                // same value still notifies.
                this.__ReceiptTypeID = value;
                RaisePropertyChanged("ReceiptTypeID");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string Language {
            get {
                return this.__Language;
            }
            set {
                this.__Language = value;
                RaisePropertyChanged("Language");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ArrayOfNameValueType ReceiptData {
            get {
                // Example: on a new ReceiptType, ReceiptData.Add(pair) works at once because this
                // first read creates the array. Assigning a whole new array raises no
                // PropertyChanged.
                if ((this.__ReceiptData == null)) {
                    this.__ReceiptData = new ArrayOfNameValueType();
                }
                return this.__ReceiptData;
            }
            set {
                this.__ReceiptData = value;
            }
        }
        
        /// <summary>
        /// Excluding the delegate field from binary serialization keeps event subscribers from
        /// being serialized with the receipt.
        /// </summary>
        [field: System.NonSerializedAttribute()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        private void RaisePropertyChanged(string propertyName) {
            // Reading the event into a local first avoids a null call if the last handler is
            // removed on another thread after the check.
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
}

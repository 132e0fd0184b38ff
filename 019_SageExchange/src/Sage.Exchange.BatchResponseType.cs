/*
 * Holds a batch reply: a nested Response object, batch number and reference strings, a net amount,
 * a count and a batch payment value. XmlSerializer reads and writes the public double-underscore
 * fields, while code uses the XmlIgnore properties that wrap them. Setters store the field, mark
 * it specified where a flag exists, then raise PropertyChanged with the property's name. The
 * constructor starts every Specified flag at true, so Net, Count and BatchPayment are written even
 * when never assigned.
 */
namespace Sage.Exchange {
    using System.Xml.Serialization;
    
    
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="BatchResponseType")]
    public class BatchResponseType : object, System.ComponentModel.INotifyPropertyChanged {
        
        /// <summary>
        /// Because IsNullable is false, XmlSerializer leaves out the Response element while this
        /// field is null. Reading the Response property creates one, and after that an element is
        /// written.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(Type=typeof(ResponseType), ElementName="Response", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public ResponseType __Response;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="BatchNumber", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __BatchNumber;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="BatchReference", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __BatchReference;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="Net", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="double")]
        public double __Net;

        /// <summary>
        /// XmlSerializer pairs a bool named after a member plus Specified with that member, and
        /// writes __Net only while this is true. XmlIgnore keeps the flag itself out of the XML.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __NetSpecified;
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Count", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="int")]
        public int __Count;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __CountSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="BatchPayment", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public BatchPaymentType __BatchPayment;
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __BatchPaymentSpecified;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ResponseType Response {
            get {
                // Any read of Response, even a check, leaves a new ResponseType behind. Assigning
                // it raises no PropertyChanged, unlike the other setters here.
                if ((this.__Response == null)) {
                    this.__Response = new ResponseType();
                }
                return this.__Response;
            }
            set {
                this.__Response = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string BatchNumber {
            get {
                return this.__BatchNumber;
            }
            set {
                this.__BatchNumber = value;
                RaisePropertyChanged("BatchNumber");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string BatchReference {
            get {
                return this.__BatchReference;
            }
            set {
                this.__BatchReference = value;
                RaisePropertyChanged("BatchReference");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public double Net {
            get {
                return this.__Net;
            }
            set {
                this.__Net = value;
                // Marking the value as specified before the event fires means a handler already
                // sees a value that will be serialized, including 0.
                this.__NetSpecified = true;
                RaisePropertyChanged("Net");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int Count {
            get {
                return this.__Count;
            }
            set {
                this.__Count = value;
                // Assigning Count re-enables its element even after __CountSpecified was cleared
                // by hand.
                this.__CountSpecified = true;
                RaisePropertyChanged("Count");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public BatchPaymentType BatchPayment {
            get {
                return this.__BatchPayment;
            }
            set {
                this.__BatchPayment = value;
                this.__BatchPaymentSpecified = true;
                RaisePropertyChanged("BatchPayment");
            }
        }
        
        /// <summary>
        /// Example: a new BatchResponseType serialized with nothing assigned still writes Net as 0
        /// and Count as 0, because these flags start true. Setting __CountSpecified to false
        /// afterwards drops the Count element.
        /// </summary>
        public BatchResponseType() {
            this.__NetSpecified = true;
            this.__CountSpecified = true;
            this.__BatchPaymentSpecified = true;
        }
        
        /// <summary>
        /// The field: target puts NonSerialized on the event's backing delegate, so binary
        /// serialization of this Serializable type does not try to carry its subscribers along.
        /// </summary>
        [field: System.NonSerializedAttribute()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        /// <summary>
        /// Copies the delegate to a local before the null check, so a handler removed on another
        /// thread between the check and the call cannot leave a null to invoke.
        /// </summary>
        private void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
}

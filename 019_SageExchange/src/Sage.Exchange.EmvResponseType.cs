/*
 * Carries the EMV tags of a response as one EmvTags element that holds an ArrayOfEmvTagType, whose
 * items are written as repeated EmvTagType elements. The EmvTags property builds an empty array on
 * first read, so callers can add tags without checking for null.
 */
namespace Sage.Exchange {
    using System.Xml.Serialization;
    
    
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="EmvResponseType")]
    public class EmvResponseType : object, System.ComponentModel.INotifyPropertyChanged {
        
        [System.Xml.Serialization.XmlElementAttribute(Type=typeof(ArrayOfEmvTagType), ElementName="EmvTags", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public ArrayOfEmvTagType __EmvTags;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ArrayOfEmvTagType EmvTags {
            get {
                // Reading EmvTags, even only to inspect it, leaves a non-null array in place, so
                // an EmvTags element is then written even if it stays empty. Assigning it raises
                // no PropertyChanged.
                if ((this.__EmvTags == null)) {
                    this.__EmvTags = new ArrayOfEmvTagType();
                }
                return this.__EmvTags;
            }
            set {
                this.__EmvTags = value;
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

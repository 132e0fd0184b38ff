/*
 * The top level of the form settings, holding a SinglePaymentUIType, a VaultOperationUIType and a
 * UIStyleType. XmlSerializer writes each as a qualified element from its public double-underscore
 * field. Each getter builds its child lazily, so reading both SinglePayment and VaultOperation
 * places both elements in the output; nothing here makes them exclusive. Setters accept null,
 * which drops that element, and raise no PropertyChanged.
 */
namespace Sage.Exchange
{    
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="UIType")]
    [System.SerializableAttribute()]
    public class UIType : System.ComponentModel.INotifyPropertyChanged
    {

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(SinglePaymentUIType), ElementName="SinglePayment", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public SinglePaymentUIType __SinglePayment;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(VaultOperationUIType), ElementName="VaultOperation", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public VaultOperationUIType __VaultOperation;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIStyleType), ElementName="UIStyle", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIStyleType __UIStyle;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public SinglePaymentUIType SinglePayment
        {
            get
            {
                if ((this.__SinglePayment == null))
                {
                    // Creating the child runs the SinglePaymentUIType constructor, which marks its
                    // four boolean flags specified. The element therefore carries those booleans
                    // as false even if nothing is set.
                    this.__SinglePayment = new SinglePaymentUIType();
                }
                return this.__SinglePayment;
            }
            set
            {
                this.__SinglePayment = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public VaultOperationUIType VaultOperation
        {
            get
            {
                if ((this.__VaultOperation == null))
                {
                    // Reading VaultOperation, even only to inspect it, is enough to add a
                    // VaultOperation element to the output.
                    this.__VaultOperation = new VaultOperationUIType();
                }
                return this.__VaultOperation;
            }
            set
            {
                this.__VaultOperation = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIStyleType UIStyle
        {
            get
            {
                if ((this.__UIStyle == null))
                {
                    this.__UIStyle = new UIStyleType();
                }
                return this.__UIStyle;
            }
            set
            {
                // Setting UIStyle to null removes the UIStyle element from the XML; a later read
                // creates a new default instance.
                this.__UIStyle = value;
            }
        }
        #region INotifyPropertyChanged Members
        [field: System.NonSerialized]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        private void RaisePropertyChanged(string propertyName)
        {
            if (this.PropertyChanged != null)
            {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
        #endregion
    }    
}

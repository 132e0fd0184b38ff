/*
 * Configures a single-payment form: nested TransactionBase and Customer field settings plus four
 * boolean switches, all serialized by XmlSerializer from the public double-underscore fields. Each
 * boolean field has a matching Specified flag. XmlSerializer consults that flag to decide whether
 * the element is written, and sets it to true when it reads the element. The constructor sets all
 * four flags true and every boolean setter sets its flag again, so through the properties the four
 * elements are always written, even when false. TransactionBase and Customer are created on first
 * read, and only the boolean setters raise PropertyChanged.
 */
namespace Sage.Exchange
{
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="SinglePaymentUIType")]
    [System.SerializableAttribute()]
    public class SinglePaymentUIType : System.ComponentModel.INotifyPropertyChanged
    {

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UITransactionBaseType), ElementName="TransactionBase", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UITransactionBaseType __TransactionBase;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIPersonType), ElementName="Customer", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIPersonType __Customer;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="PostAuthorizationAnalysis", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="boolean")]
        public bool __PostAuthorizationAnalysis;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __PostAuthorizationAnalysisSpecified;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="CVVPrompt", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="boolean")]
        public bool __CVVPrompt;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __CVVPromptSpecified;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="CanEditAccount", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="boolean")]
        public bool __CanEditAccount;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __CanEditAccountSpecified;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="CanUseExternalDevice", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="boolean")]
        public bool __CanUseExternalDevice;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __CanUseExternalDeviceSpecified;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UITransactionBaseType TransactionBase
        {
            get
            {
                // Reading this property is enough to add a TransactionBase element to the output,
                // because a non-null field is serialized while a null one with IsNullable false is
                // skipped.
                if ((this.__TransactionBase == null))
                {
                    this.__TransactionBase = new UITransactionBaseType();
                }
                return this.__TransactionBase;
            }
            set
            {
                this.__TransactionBase = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIPersonType Customer
        {
            get
            {
                // A new UIPersonType is itself an empty tree whose own children are also created
                // only when read.
                if ((this.__Customer == null))
                {
                    this.__Customer = new UIPersonType();
                }
                return this.__Customer;
            }
            set
            {
                // Assigning null removes the Customer element from the XML until a later read
                // recreates a default.
                this.__Customer = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool PostAuthorizationAnalysis
        {
            get
            {
                return this.__PostAuthorizationAnalysis;
            }
            set
            {
                this.__PostAuthorizationAnalysis = value;
                // Marks the element as present so it is serialized. Without this line, a value
                // assigned after the public flag had been cleared would be dropped from the XML.
                this.__PostAuthorizationAnalysisSpecified = true;
                this.RaisePropertyChanged("PostAuthorizationAnalysis");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CVVPrompt
        {
            get
            {
                return this.__CVVPrompt;
            }
            set
            {
                this.__CVVPrompt = value;
                // The flag is set before the event is raised, so a handler that serializes the
                // object sees CVVPrompt included.
                this.__CVVPromptSpecified = true;
                this.RaisePropertyChanged("CVVPrompt");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CanEditAccount
        {
            get
            {
                return this.__CanEditAccount;
            }
            set
            {
                this.__CanEditAccount = value;
                // Example: setting CanEditAccount = false still writes a CanEditAccount element
                // with value false, because the flag becomes true.
                this.__CanEditAccountSpecified = true;
                this.RaisePropertyChanged("CanEditAccount");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CanUseExternalDevice
        {
            get
            {
                return this.__CanUseExternalDevice;
            }
            set
            {
                this.__CanUseExternalDevice = value;
                this.__CanUseExternalDeviceSpecified = true;
                this.RaisePropertyChanged("CanUseExternalDevice");
            }
        }
        #region INotifyPropertyChanged Members
        [field: System.NonSerialized]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Starting with every Specified flag true means a freshly built object writes all four
        /// booleans as false instead of leaving them out. A caller who wants an element omitted
        /// must clear the matching public Specified field directly.
        /// </summary>
        public SinglePaymentUIType()
        {
            __PostAuthorizationAnalysisSpecified = true;
            __CVVPromptSpecified = true;
            __CanEditAccountSpecified = true;
            __CanUseExternalDeviceSpecified = true;
        }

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

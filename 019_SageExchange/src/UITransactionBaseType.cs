/*
 * Gathers the UIFieldType settings for six transaction-level fields of a payment form, such as the
 * amounts, reference and authorization code. XmlSerializer writes each setting from its public
 * double-underscore field and skips the properties. Each getter creates a default UIFieldType when
 * its field is null, so which elements appear in the XML depends on which properties were read or
 * set. Setters store the given reference, accept null and raise no event.
 */
namespace Sage.Exchange
{
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="UITransactionBaseType")]
    [System.SerializableAttribute()]
    public class UITransactionBaseType : System.ComponentModel.INotifyPropertyChanged
    {

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIFieldType), ElementName="Reference1", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIFieldType __Reference1;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIFieldType), ElementName="Amount", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIFieldType __Amount;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIFieldType), ElementName="TaxAmount", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIFieldType __TaxAmount;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIFieldType), ElementName="ShippingAmount", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIFieldType __ShippingAmount;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIFieldType), ElementName="AuthCode", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIFieldType __AuthCode;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIFieldType), ElementName="CustomerNumber", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIFieldType __CustomerNumber;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIFieldType Reference1
        {
            get
            {
                // Example: on a new object where only Amount.Enabled = true was set, serialization
                // writes just an Amount element with Enabled true and Visible false. The other
                // five fields stay null and are omitted.
                if ((this.__Reference1 == null))
                {
                    this.__Reference1 = new UIFieldType();
                }
                return this.__Reference1;
            }
            set
            {
                // A null value is kept as given, and the element stays out of the XML until a
                // later read recreates a default.
                this.__Reference1 = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIFieldType Amount
        {
            get
            {
                if ((this.__Amount == null))
                {
                    // Only this object's reference is created here. Setting Amount.Visible later
                    // raises PropertyChanged on the UIFieldType, not on this object, so listeners
                    // must subscribe to the child.
                    this.__Amount = new UIFieldType();
                }
                return this.__Amount;
            }
            set
            {
                this.__Amount = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIFieldType TaxAmount
        {
            get
            {
                if ((this.__TaxAmount == null))
                {
                    this.__TaxAmount = new UIFieldType();
                }
                return this.__TaxAmount;
            }
            set
            {
                this.__TaxAmount = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIFieldType ShippingAmount
        {
            get
            {
                if ((this.__ShippingAmount == null))
                {
                    this.__ShippingAmount = new UIFieldType();
                }
                return this.__ShippingAmount;
            }
            set
            {
                // Because the reference is not copied, giving TaxAmount and ShippingAmount the
                // same instance would make one change show up in both elements.
                this.__ShippingAmount = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIFieldType AuthCode
        {
            get
            {
                if ((this.__AuthCode == null))
                {
                    this.__AuthCode = new UIFieldType();
                }
                return this.__AuthCode;
            }
            set
            {
                this.__AuthCode = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIFieldType CustomerNumber
        {
            get
            {
                if ((this.__CustomerNumber == null))
                {
                    this.__CustomerNumber = new UIFieldType();
                }
                return this.__CustomerNumber;
            }
            set
            {
                this.__CustomerNumber = value;
            }
        }
        #region INotifyPropertyChanged Members
        [field: System.NonSerialized]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Raises the event with this object as sender. Nothing is raised when there are no
        /// subscribers.
        /// </summary>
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

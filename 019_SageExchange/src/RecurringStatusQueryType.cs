/*
 * Carries one recurring-status query: a merchant plus RecurringID, StartDate and EndDate strings.
 * XmlSerializer writes each value from its public double-underscore field, not from the property.
 * The dates are plain strings and are neither parsed nor checked here. Setting any of the three
 * strings raises PropertyChanged with that property's name, but replacing Merchant does not. Null
 * fields with IsNullable false are omitted from output, so reading Merchant while it is null
 * creates an empty MerchantType, and that read alone makes a Merchant element appear at the next
 * serialization.
 */
namespace Sage.Exchange
{
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="RecurringStatusQueryType")]
    [System.SerializableAttribute()]
    public class RecurringStatusQueryType : System.ComponentModel.INotifyPropertyChanged
    {

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(MerchantType), ElementName="Merchant", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public MerchantType __Merchant;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="RecurringID", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __RecurringID;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="StartDate", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __StartDate;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="EndDate", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __EndDate;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public MerchantType Merchant
        {
            get
            {
                // Lazy creation lets a caller set nested merchant values without assigning a
                // MerchantType first, at the cost of turning an absent element into an empty one.
                if ((this.__Merchant == null))
                {
                    this.__Merchant = new MerchantType();
                }
                return this.__Merchant;
            }
            set
            {
                this.__Merchant = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string RecurringID
        {
            get
            {
                return this.__RecurringID;
            }
            set
            {
                // The value is stored before the event is raised, so handlers read the new value.
                // The event fires on every assignment, including one that repeats the current
                // value.
                this.__RecurringID = value;
                this.RaisePropertyChanged("RecurringID");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string StartDate
        {
            get
            {
                return this.__StartDate;
            }
            set
            {
                // Assigning null leaves StartDate out of the serialized XML.
                this.__StartDate = value;
                this.RaisePropertyChanged("StartDate");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string EndDate
        {
            get
            {
                return this.__EndDate;
            }
            set
            {
                this.__EndDate = value;
                this.RaisePropertyChanged("EndDate");
            }
        }
        #region INotifyPropertyChanged Members
        [field: System.NonSerialized]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Handlers receive this object as sender and the name passed by the setter. When there are
        /// no subscribers, nothing is raised.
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

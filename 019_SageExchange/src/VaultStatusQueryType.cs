/*
 * Queries the status of one vault entry, naming the merchant and the VaultID string, both
 * serialized from public double-underscore fields. Merchant is created empty on first read, so
 * reading it adds a Merchant element, while VaultID is left out of the XML as long as it is null.
 */
namespace Sage.Exchange
{   
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="VaultStatusQueryType")]
    [System.SerializableAttribute()]
    public class VaultStatusQueryType : System.ComponentModel.INotifyPropertyChanged
    {

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(MerchantType), ElementName="Merchant", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public MerchantType __Merchant;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="VaultID", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __VaultID;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public MerchantType Merchant
        {
            get
            {
                if ((this.__Merchant == null))
                {
                    // Creating the merchant here means callers can fill its values directly, but
                    // the element is then always written.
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
        public string VaultID
        {
            get
            {
                return this.__VaultID;
            }
            set
            {
                // The value is stored first and the event raised after, so handlers read the new
                // ID. The event fires on every assignment, including one that repeats the current
                // value.
                this.__VaultID = value;
                this.RaisePropertyChanged("VaultID");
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

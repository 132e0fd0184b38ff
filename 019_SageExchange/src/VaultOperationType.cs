/*
 * Describes one vault operation: a VaultID string, the merchant and a VaultStorageType, all
 * serialized from the public double-underscore fields. VaultID is stored and sent as given, with
 * no format check, and its setter raises PropertyChanged. Merchant and VaultStorage are created on
 * first read and raise nothing when replaced. Because a null field is left out of the XML, VaultID
 * is omitted until it is given a non-null value, whereas reading Merchant or VaultStorage is
 * enough to include them.
 */
namespace Sage.Exchange
{
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="VaultOperationType")]
    [System.SerializableAttribute()]
    public class VaultOperationType : System.ComponentModel.INotifyPropertyChanged
    {

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="VaultID", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __VaultID;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(MerchantType), ElementName="Merchant", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public MerchantType __Merchant;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(VaultStorageType), ElementName="VaultStorage", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public VaultStorageType __VaultStorage;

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
                // Assigning null omits VaultID from the output. The event fires on every
                // assignment, even when the value is unchanged.
                this.__VaultID = value;
                this.RaisePropertyChanged("VaultID");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public MerchantType Merchant
        {
            get
            {
                if ((this.__Merchant == null))
                {
                    // Lazy creation means that reading Merchant, even only to check it, adds a
                    // Merchant element to the next serialization.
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
        public VaultStorageType VaultStorage
        {
            get
            {
                if ((this.__VaultStorage == null))
                {
                    // Lazy creation lets callers set storage options without building a
                    // VaultStorageType first.
                    this.__VaultStorage = new VaultStorageType();
                }
                return this.__VaultStorage;
            }
            set
            {
                this.__VaultStorage = value;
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

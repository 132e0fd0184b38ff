/*
 * Holds the UIFieldType settings for the account number field of a vault form, serialized as an
 * AccountNumber element from the public __AccountNumber field. The getter builds a default
 * UIFieldType on first read, so a read alone makes the element appear with Enabled and Visible
 * false.
 */
namespace Sage.Exchange
{
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="VaultOperationUIType")]
    [System.SerializableAttribute()]
    public class VaultOperationUIType : System.ComponentModel.INotifyPropertyChanged
    {

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIFieldType), ElementName="AccountNumber", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIFieldType __AccountNumber;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIFieldType AccountNumber
        {
            get
            {
                if ((this.__AccountNumber == null))
                {
                    this.__AccountNumber = new UIFieldType();
                }
                return this.__AccountNumber;
            }
            set
            {
                // Null is accepted and drops the AccountNumber element. No PropertyChanged event
                // is raised.
                this.__AccountNumber = value;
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

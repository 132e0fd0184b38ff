/*
 * Pairs a CompanyType with a PersonType contact for an account, serialized as Company and Contact
 * elements from the public double-underscore fields. Both getters create the child on first read,
 * so a read alone adds that element to the XML, while assigning null removes it. Neither setter
 * raises PropertyChanged.
 */
namespace Sage.Exchange
{
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="VaultAccountType")]
    [System.SerializableAttribute()]
    public class VaultAccountType : System.ComponentModel.INotifyPropertyChanged
    {

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(CompanyType), ElementName="Company", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public CompanyType __Company;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(PersonType), ElementName="Contact", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public PersonType __Contact;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public CompanyType Company
        {
            get
            {
                if ((this.__Company == null))
                {
                    // Example: reading only Company on a new object and then serializing writes a
                    // Company element holding a default CompanyType and no Contact element.
                    this.__Company = new CompanyType();
                }
                return this.__Company;
            }
            set
            {
                this.__Company = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public PersonType Contact
        {
            get
            {
                if ((this.__Contact == null))
                {
                    this.__Contact = new PersonType();
                }
                return this.__Contact;
            }
            set
            {
                // The reference is stored without copying, so later changes through the caller's
                // PersonType are reflected here.
                this.__Contact = value;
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

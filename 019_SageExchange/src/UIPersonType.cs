/*
 * Combines a UINameType and a UIAddressType as the customer settings of a form, serialized as Name
 * and Address elements from the public double-underscore fields. Both getters build the child on
 * first read, which gives callers a path such as Address.City.Enabled with no null checks. Each
 * created child starts with its own fields null, so only the parts that are read end up in the
 * XML.
 */
namespace Sage.Exchange
{   
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="UIPersonType")]
    [System.SerializableAttribute()]
    public class UIPersonType : System.ComponentModel.INotifyPropertyChanged
    {

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UINameType), ElementName="Name", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UINameType __Name;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIAddressType), ElementName="Address", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIAddressType __Address;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UINameType Name
        {
            get
            {
                if ((this.__Name == null))
                {
                    this.__Name = new UINameType();
                }
                return this.__Name;
            }
            set
            {
                // Setting null removes the Name element from the output. No PropertyChanged event
                // is raised when either child is replaced.
                this.__Name = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIAddressType Address
        {
            get
            {
                if ((this.__Address == null))
                {
                    this.__Address = new UIAddressType();
                }
                return this.__Address;
            }
            set
            {
                this.__Address = value;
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

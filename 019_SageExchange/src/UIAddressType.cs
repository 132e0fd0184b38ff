/*
 * Groups nine UIFieldType settings, one for each address or contact field shown on a form,
 * serialized by XmlSerializer as qualified elements from the public double-underscore fields.
 * Every getter creates an empty UIFieldType when its field is null. Because a null field is
 * omitted from the XML while a created one is written, merely reading a property changes the
 * serialized output. A new UIFieldType starts with both its flags marked specified, so an element
 * created this way is written with Enabled and Visible both false. None of the setters raise
 * PropertyChanged. Replacing a whole field object is therefore not reported here, and changes
 * inside a UIFieldType are raised by that object, not by this one.
 */
namespace Sage.Exchange
{
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="UIAddressType")]
    [System.SerializableAttribute()]
    public class UIAddressType : System.ComponentModel.INotifyPropertyChanged
    {

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIFieldType), ElementName="AddressLine1", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIFieldType __AddressLine1;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIFieldType), ElementName="AddressLine2", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIFieldType __AddressLine2;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIFieldType), ElementName="City", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIFieldType __City;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIFieldType), ElementName="State", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIFieldType __State;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIFieldType), ElementName="ZipCode", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIFieldType __ZipCode;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIFieldType), ElementName="Country", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIFieldType __Country;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIFieldType), ElementName="EmailAddress", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIFieldType __EmailAddress;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIFieldType), ElementName="Telephone", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIFieldType __Telephone;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIFieldType), ElementName="Fax", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIFieldType __Fax;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIFieldType AddressLine1
        {
            get
            {
                // Callers can write AddressLine1.Enabled = true on a fresh object without a null
                // check, because the getter supplies the instance.
                if ((this.__AddressLine1 == null))
                {
                    this.__AddressLine1 = new UIFieldType();
                }
                return this.__AddressLine1;
            }
            set
            {
                // Assigning null is allowed and removes the AddressLine1 element from the output
                // until the getter is read again and recreates it.
                this.__AddressLine1 = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIFieldType AddressLine2
        {
            get
            {
                if ((this.__AddressLine2 == null))
                {
                    this.__AddressLine2 = new UIFieldType();
                }
                return this.__AddressLine2;
            }
            set
            {
                // Setters store the given reference without copying it. Assigning one UIFieldType
                // to two properties therefore makes both elements share and serialize the same
                // values.
                this.__AddressLine2 = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIFieldType City
        {
            get
            {
                // Example: on a new object, reading only City and State before serializing yields
                // City and State elements, each with Enabled and Visible false, and no other
                // address elements.
                if ((this.__City == null))
                {
                    this.__City = new UIFieldType();
                }
                return this.__City;
            }
            set
            {
                this.__City = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIFieldType State
        {
            get
            {
                if ((this.__State == null))
                {
                    this.__State = new UIFieldType();
                }
                return this.__State;
            }
            set
            {
                this.__State = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIFieldType ZipCode
        {
            get
            {
                if ((this.__ZipCode == null))
                {
                    this.__ZipCode = new UIFieldType();
                }
                return this.__ZipCode;
            }
            set
            {
                this.__ZipCode = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIFieldType Country
        {
            get
            {
                if ((this.__Country == null))
                {
                    // The new instance runs the UIFieldType constructor, which marks Enabled and
                    // Visible as specified.
                    this.__Country = new UIFieldType();
                }
                return this.__Country;
            }
            set
            {
                this.__Country = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIFieldType EmailAddress
        {
            get
            {
                if ((this.__EmailAddress == null))
                {
                    // As with the other getters, one read is enough to fix EmailAddress in place;
                    // later reads return the same instance.
                    this.__EmailAddress = new UIFieldType();
                }
                return this.__EmailAddress;
            }
            set
            {
                this.__EmailAddress = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIFieldType Telephone
        {
            get
            {
                if ((this.__Telephone == null))
                {
                    this.__Telephone = new UIFieldType();
                }
                return this.__Telephone;
            }
            set
            {
                this.__Telephone = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIFieldType Fax
        {
            get
            {
                if ((this.__Fax == null))
                {
                    this.__Fax = new UIFieldType();
                }
                return this.__Fax;
            }
            set
            {
                // Setting Fax to a new UIFieldType discards any Enabled or Visible values held by
                // the previous instance.
                this.__Fax = value;
            }
        }
        #region INotifyPropertyChanged Members
        /// <summary>
        /// NonSerialized keeps event subscribers out of binary serialization, which
        /// SerializableAttribute on the class enables.
        /// </summary>
        [field: System.NonSerialized]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Invokes subscribers with this object as sender. A null event means there are no
        /// subscribers, and nothing is raised.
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

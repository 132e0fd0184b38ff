/*
 * Groups the UIFieldType settings for the first name, MI and last name parts of a name, each
 * serialized from its public double-underscore field. Each getter creates an empty UIFieldType on
 * first read, so reading a part adds its element to the next serialized output with Enabled and
 * Visible false unless they are changed. The setters only store the reference and raise no event.
 */
namespace Sage.Exchange
{
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="UINameType")]
    [System.SerializableAttribute()]
    public class UINameType : System.ComponentModel.INotifyPropertyChanged
    {

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIFieldType), ElementName="FirstName", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIFieldType __FirstName;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIFieldType), ElementName="MI", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIFieldType __MI;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIFieldType), ElementName="LastName", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIFieldType __LastName;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIFieldType FirstName
        {
            get
            {
                if ((this.__FirstName == null))
                {
                    // Example: new UINameType().FirstName.Visible = true leaves MI and LastName
                    // null, so only a FirstName element is written, with Visible true and Enabled
                    // false.
                    this.__FirstName = new UIFieldType();
                }
                return this.__FirstName;
            }
            set
            {
                this.__FirstName = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIFieldType MI
        {
            get
            {
                if ((this.__MI == null))
                {
                    this.__MI = new UIFieldType();
                }
                return this.__MI;
            }
            set
            {
                // Assigning null drops the MI element from the output, and the next read brings
                // back a default instance.
                this.__MI = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIFieldType LastName
        {
            get
            {
                if ((this.__LastName == null))
                {
                    this.__LastName = new UIFieldType();
                }
                return this.__LastName;
            }
            set
            {
                // The stored reference is not copied, so later changes made through the caller's
                // object also appear here.
                this.__LastName = value;
            }
        }
        #region INotifyPropertyChanged Members
        /// <summary>
        /// NonSerialized keeps event subscribers out of binary serialization of these name
        /// settings.
        /// </summary>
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

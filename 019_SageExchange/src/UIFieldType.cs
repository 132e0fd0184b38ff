/*
 * Holds the two switches, Enabled and Visible, that control one field on a form. Each switch is
 * paired with a Specified flag that XmlSerializer reads to decide whether the element is written.
 * The constructor marks both flags as specified, so a default instance serializes Enabled and
 * Visible as false instead of omitting them. Each setter marks its flag again and then raises
 * PropertyChanged.
 */
namespace Sage.Exchange
{    
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="UIFieldType")]
    [System.SerializableAttribute()]
    public class UIFieldType : System.ComponentModel.INotifyPropertyChanged
    {

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Enabled", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="boolean")]
        public bool __Enabled;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __EnabledSpecified;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Visible", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="boolean")]
        public bool __Visible;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __VisibleSpecified;

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool Enabled
        {
            get
            {
                return this.__Enabled;
            }
            set
            {
                this.__Enabled = value;
                // Setting the flag here restores output for this element even if a caller had
                // cleared __EnabledSpecified on the public field.
                this.__EnabledSpecified = true;
                this.RaisePropertyChanged("Enabled");
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool Visible
        {
            get
            {
                return this.__Visible;
            }
            set
            {
                this.__Visible = value;
                // The flag is set before the event, so handlers that serialize see Visible
                // included.
                this.__VisibleSpecified = true;
                this.RaisePropertyChanged("Visible");
            }
        }
        #region INotifyPropertyChanged Members
        [field: System.NonSerialized]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// To leave an element out of the XML, clear its public Specified field after construction;
        /// a later call to the setter switches it back on.
        /// </summary>
        public UIFieldType()
        {
            __EnabledSpecified = true;
            __VisibleSpecified = true;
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

/*
 * Holds plain data types that XmlSerializer maps to XML: a style tree for a wizard-like UI, a
 * query carrying a merchant, a request with signature attributes and item strings, a terminal
 * display item list and terminal debit settings. Each type stores its data in public
 * double-underscore fields that carry the XmlElement mappings, while same-named public properties
 * are marked XmlIgnore and form the working API, so serialization reads and writes the fields
 * without running property code. Object-valued properties create an empty child on first read, and
 * value-type members are paired with a Specified flag that decides whether the element is written.
 * Scalar setters raise INotifyPropertyChanged notifications, and the ArrayOf wrappers expose a
 * List through Add, an indexer, Count, Clear and Remove.
 */
namespace Sage.Exchange {
    /// <summary>
    /// Root of the style tree, with six child elements: five use UIElementStyleType, and
    /// WizardSupport uses the derived UIWizardSupportStyle. A child whose field is still null is
    /// left out of the XML because IsNullable is false. Reading the matching property creates an
    /// empty child, though, and that child is then written as an element, even if it has no content
    /// of its own.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="UIStyleType")]
    public class UIStyleType : System.ComponentModel.INotifyPropertyChanged {
        
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIElementStyleType), ElementName="Wizard", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIElementStyleType __Wizard;
        
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIElementStyleType), ElementName="WizardTitle", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIElementStyleType __WizardTitle;
        
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIElementStyleType), ElementName="WizardStepLeft", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIElementStyleType __WizardStepLeft;
        
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIElementStyleType), ElementName="WizardStepRight", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIElementStyleType __WizardStepRight;
        
        /// <summary>
        /// Declared with the derived type, so this element carries Visible as well as the inherited
        /// border, background and font children.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIWizardSupportStyle), ElementName="WizardSupport", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIWizardSupportStyle __WizardSupport;
        
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIElementStyleType), ElementName="Buttons", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIElementStyleType __Buttons;
        
        /// <summary>
        /// Creates the child on first read, so callers can chain calls such as
        /// Wizard.BorderStyle.BorderTop = 2 without a null check. Assigning null through the setter
        /// lets the next read create a fresh empty instance. Replacing the child raises no
        /// PropertyChanged; only the scalar setters in this code notify.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIElementStyleType Wizard {
            get {
                if ((this.__Wizard == null)) {
                    this.__Wizard = new UIElementStyleType();
                }
                return this.__Wizard;
            }
            set {
                this.__Wizard = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIElementStyleType WizardTitle {
            get {
                if ((this.__WizardTitle == null)) {
                    this.__WizardTitle = new UIElementStyleType();
                }
                return this.__WizardTitle;
            }
            set {
                this.__WizardTitle = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIElementStyleType WizardStepLeft {
            get {
                if ((this.__WizardStepLeft == null)) {
                    this.__WizardStepLeft = new UIElementStyleType();
                }
                return this.__WizardStepLeft;
            }
            set {
                this.__WizardStepLeft = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIElementStyleType WizardStepRight {
            get {
                if ((this.__WizardStepRight == null)) {
                    this.__WizardStepRight = new UIElementStyleType();
                }
                return this.__WizardStepRight;
            }
            set {
                this.__WizardStepRight = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIWizardSupportStyle WizardSupport {
            get {
                if ((this.__WizardSupport == null)) {
                    this.__WizardSupport = new UIWizardSupportStyle();
                }
                return this.__WizardSupport;
            }
            set {
                this.__WizardSupport = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIElementStyleType Buttons {
            get {
                if ((this.__Buttons == null)) {
                    this.__Buttons = new UIElementStyleType();
                }
                return this.__Buttons;
            }
            set {
                this.__Buttons = value;
            }
        }
        
        /// <summary>
        /// The backing delegate field is marked NonSerialized, so runtime serialization of the
        /// object does not try to carry its subscribers along with the data.
        /// </summary>
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Style for one UI region: a border, a background color string, and separate font styles for
    /// labels and fields. It is also the base class of UIWizardSupportStyle, which adds Visible.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="UIElementStyleType")]
    public class UIElementStyleType : System.ComponentModel.INotifyPropertyChanged {
        
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIBorderStyleType), ElementName="BorderStyle", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIBorderStyleType __BorderStyle;
        
        /// <summary>
        /// DataType "string" writes the value as text unchanged. A null value is omitted from the
        /// output because IsNullable is false.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="BackgroundColor", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __BackgroundColor;
        
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIFontStyleType), ElementName="LabelStyle", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIFontStyleType __LabelStyle;
        
        [System.Xml.Serialization.XmlElementAttribute(typeof(UIFontStyleType), ElementName="FieldStyle", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public UIFontStyleType __FieldStyle;
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIBorderStyleType BorderStyle {
            get {
                if ((this.__BorderStyle == null)) {
                    this.__BorderStyle = new UIBorderStyleType();
                }
                return this.__BorderStyle;
            }
            set {
                this.__BorderStyle = value;
            }
        }
        
        /// <summary>
        /// Unlike the object-valued members, this has no lazy default. It stays null, and is not
        /// written to the XML, until a caller sets it.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string BackgroundColor {
            get {
                return this.__BackgroundColor;
            }
            set {
                this.__BackgroundColor = value;
                // Raised after the field is stored, so a handler that reads BackgroundColor sees
                // the new value. It fires on every set, including when the value is unchanged.
                this.RaisePropertyChanged("BackgroundColor");
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIFontStyleType LabelStyle {
            get {
                if ((this.__LabelStyle == null)) {
                    this.__LabelStyle = new UIFontStyleType();
                }
                return this.__LabelStyle;
            }
            set {
                this.__LabelStyle = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public UIFontStyleType FieldStyle {
            get {
                if ((this.__FieldStyle == null)) {
                    this.__FieldStyle = new UIFontStyleType();
                }
                return this.__FieldStyle;
            }
            set {
                this.__FieldStyle = value;
            }
        }
        
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Handlers run only when at least one is attached. With none attached, setters just store
        /// their value.
        /// </summary>
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Border settings: four integer widths, each with its own Specified flag, plus a color string
    /// that has no flag because a null string is simply omitted.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="UIBorderStyleType")]
    public class UIBorderStyleType : System.ComponentModel.INotifyPropertyChanged {
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="BorderTop", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="int")]
        public int __BorderTop;
        
        /// <summary>
        /// XmlSerializer pairs a bool whose name is a member name plus "Specified" with that
        /// member. When the flag is false, __BorderTop is left out of the output. When reading, the
        /// serializer sets the flag to true if the element is present.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __BorderTopSpecified;
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="BorderBottom", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="int")]
        public int __BorderBottom;
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __BorderBottomSpecified;
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="BorderLeft", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="int")]
        public int __BorderLeft;
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __BorderLeftSpecified;
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="BorderRight", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="int")]
        public int __BorderRight;
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __BorderRightSpecified;
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="BorderColor", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __BorderColor;
        
        /// <summary>
        /// Setting any value, including 0, also sets the Specified flag, so the width will be
        /// written on the next serialization.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int BorderTop {
            get {
                return this.__BorderTop;
            }
            set {
                this.__BorderTop = value;
                this.__BorderTopSpecified = true;
                this.RaisePropertyChanged("BorderTop");
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int BorderBottom {
            get {
                return this.__BorderBottom;
            }
            set {
                this.__BorderBottom = value;
                this.__BorderBottomSpecified = true;
                this.RaisePropertyChanged("BorderBottom");
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int BorderLeft {
            get {
                return this.__BorderLeft;
            }
            set {
                this.__BorderLeft = value;
                this.__BorderLeftSpecified = true;
                this.RaisePropertyChanged("BorderLeft");
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int BorderRight {
            get {
                return this.__BorderRight;
            }
            set {
                this.__BorderRight = value;
                this.__BorderRightSpecified = true;
                this.RaisePropertyChanged("BorderRight");
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string BorderColor {
            get {
                return this.__BorderColor;
            }
            set {
                this.__BorderColor = value;
                this.RaisePropertyChanged("BorderColor");
            }
        }
        
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// All four flags start true, so a new border writes all four widths, using 0 for any width
        /// never set. Clear a flag to omit that element. XmlSerializer also runs this constructor
        /// before filling an object from XML. A border read from XML that has no BorderLeft element
        /// therefore still reports that width as specified, with value 0.
        /// </summary>
        public UIBorderStyleType() {
            this.__BorderTopSpecified = true;
            this.__BorderBottomSpecified = true;
            this.__BorderLeftSpecified = true;
            this.__BorderRightSpecified = true;
        }
        /// <summary>
        /// Called by each scalar setter after the field and any Specified flag are updated. It
        /// sends the property name exactly as the setter passes it.
        /// </summary>
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Font settings: family and color as strings that are omitted when null, and an integer size
    /// guarded by a Specified flag.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="UIFontStyleType")]
    public class UIFontStyleType : System.ComponentModel.INotifyPropertyChanged {
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Family", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __Family;
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Color", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __Color;
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Size", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="int")]
        public int __Size;
        
        /// <summary>
        /// Decides whether Size is written. It is set by the constructor and by the Size setter,
        /// and it is never cleared here.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __SizeSpecified;
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string Family {
            get {
                return this.__Family;
            }
            set {
                this.__Family = value;
                this.RaisePropertyChanged("Family");
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string Color {
            get {
                return this.__Color;
            }
            set {
                this.__Color = value;
                this.RaisePropertyChanged("Color");
            }
        }
        
        /// <summary>
        /// A size of 0 is still written, because the setter marks it specified whatever the value.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int Size {
            get {
                return this.__Size;
            }
            set {
                this.__Size = value;
                this.__SizeSpecified = true;
                this.RaisePropertyChanged("Size");
            }
        }
        
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Size starts unset but specified, so a new font style writes Size as 0 until a real size
        /// is assigned.
        /// </summary>
        public UIFontStyleType() {
            this.__SizeSpecified = true;
        }
        /// <summary>
        /// Takes the name of the property that changed, and only the setters in this class call it.
        /// </summary>
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Element style with an extra Visible flag. Through inheritance it keeps BorderStyle,
    /// BackgroundColor, LabelStyle and FieldStyle, and it is used only for the WizardSupport child
    /// of UIStyleType.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="UIWizardSupportStyle")]
    public class UIWizardSupportStyle : UIElementStyleType, System.ComponentModel.INotifyPropertyChanged {
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Visible", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="boolean")]
        public bool __Visible;
        
        /// <summary>
        /// Controls whether Visible is written. Without it, a default false could not be told apart
        /// from an absent element when writing.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __VisibleSpecified;
        
        /// <summary>
        /// The setter marks the flag as specified, so assigning false explicitly still writes
        /// Visible as false.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool Visible {
            get {
                return this.__Visible;
            }
            set {
                this.__Visible = value;
                this.__VisibleSpecified = true;
                this.RaisePropertyChanged("Visible");
            }
        }
        
        /// <summary>
        /// This class declares its own PropertyChanged event, separate from the one declared by
        /// UIElementStyleType. Visible changes are raised on this event, while the inherited
        /// BackgroundColor setter raises the base class's event. A handler attached to one event
        /// does not receive changes raised on the other.
        /// </summary>
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// The base constructor runs first and sets nothing. This constructor then marks Visible as
        /// specified, so a new instance writes Visible as false.
        /// </summary>
        public UIWizardSupportStyle() {
            this.__VisibleSpecified = true;
        }
        /// <summary>
        /// Private to this class, so it raises only this class's event, never the inherited one.
        /// </summary>
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Wraps a single Merchant element. Its getter creates an empty merchant on first read, as the
    /// other object-valued properties do.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="AccountQueryType")]
    public class AccountQueryType : System.ComponentModel.INotifyPropertyChanged {
        
        [System.Xml.Serialization.XmlElementAttribute(typeof(MerchantType), ElementName="Merchant", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public MerchantType __Merchant;
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public MerchantType Merchant {
            get {
                if ((this.__Merchant == null)) {
                    this.__Merchant = new MerchantType();
                }
                return this.__Merchant;
            }
            set {
                this.__Merchant = value;
            }
        }
        
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Groups a merchant, a reference string, a list of signature attributes, a display text for
    /// the items, and the item strings. Reference types are used throughout, so there are no
    /// Specified flags, and null members are simply not written.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="HeathcareSignatureType")]
    public class HeathcareSignatureType : System.ComponentModel.INotifyPropertyChanged {
        
        [System.Xml.Serialization.XmlElementAttribute(typeof(MerchantType), ElementName="Merchant", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public MerchantType __Merchant;
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="VANReference", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __VANReference;
        
        /// <summary>
        /// Holds the wrapper type, so the XML has a SignatureAttributes element with one
        /// SignatureAttributeType child per entry.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(typeof(ArrayOfSignatureAttributeType), ElementName="SignatureAttributes", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public ArrayOfSignatureAttributeType __SignatureAttributes;
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="ItemsDisplayText", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __ItemsDisplayText;
        
        /// <summary>
        /// The Items element holds one "string" child per entry, through ArrayOfString.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(typeof(ArrayOfString), ElementName="Items", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public ArrayOfString __Items;
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public MerchantType Merchant {
            get {
                if ((this.__Merchant == null)) {
                    this.__Merchant = new MerchantType();
                }
                return this.__Merchant;
            }
            set {
                this.__Merchant = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string VANReference {
            get {
                return this.__VANReference;
            }
            set {
                this.__VANReference = value;
                this.RaisePropertyChanged("VANReference");
            }
        }
        
        /// <summary>
        /// Reading this creates an empty wrapper, which then serializes as an empty
        /// SignatureAttributes element rather than being omitted.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ArrayOfSignatureAttributeType SignatureAttributes {
            get {
                if ((this.__SignatureAttributes == null)) {
                    this.__SignatureAttributes = new ArrayOfSignatureAttributeType();
                }
                return this.__SignatureAttributes;
            }
            set {
                this.__SignatureAttributes = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string ItemsDisplayText {
            get {
                return this.__ItemsDisplayText;
            }
            set {
                this.__ItemsDisplayText = value;
                this.RaisePropertyChanged("ItemsDisplayText");
            }
        }
        
        /// <summary>
        /// Lets callers write Items.Add("...") directly, because the wrapper and its inner list are
        /// both created on first use.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ArrayOfString Items {
            get {
                if ((this.__Items == null)) {
                    this.__Items = new ArrayOfString();
                }
                return this.__Items;
            }
            set {
                this.__Items = value;
            }
        }
        
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Collection wrapper for signature attributes. The List field carries XmlElement rather than
    /// XmlArray, so each entry is written as a SignatureAttributeType element directly inside the
    /// wrapper's own element, with no extra container.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="ArrayOfSignatureAttributeType")]
    public class ArrayOfSignatureAttributeType : System.ComponentModel.INotifyPropertyChanged {
        
        /// <summary>
        /// IsNullable is true, so a null entry is written as an element marked xsi:nil instead of
        /// being dropped. This keeps the entry count the same on a round trip.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(typeof(SignatureAttributeType), ElementName="SignatureAttributeType", IsNullable=true, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public System.Collections.Generic.List<SignatureAttributeType> __SignatureAttributeType;
        
        /// <summary>
        /// DispId -4 is the standard COM dispatch id for an enumerator member. The method also lets
        /// C# foreach walk the wrapper, yielding each item typed as object.
        /// </summary>
        [System.Runtime.InteropServices.DispId(-4)]
        public System.Collections.IEnumerator GetEnumerator() {
            return this.SignatureAttributeType.GetEnumerator();
        }
        
        /// <summary>
        /// Goes through the lazy property, so the first Add creates the list. Duplicates and null
        /// are accepted as List&lt;T&gt; allows.
        /// </summary>
        public void Add(SignatureAttributeType obj) {
            this.SignatureAttributeType.Add(obj);
        }
        
        /// <summary>
        /// Read-only, so entries can be replaced only through the SignatureAttributeType list
        /// itself. An index outside 0 to Count-1 throws ArgumentOutOfRangeException from the List.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public SignatureAttributeType this[int index] {
            get {
                return this.SignatureAttributeType[index];
            }
        }
        
        /// <summary>
        /// Reading Count on a new wrapper creates an empty list and returns 0.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int Count {
            get {
                return this.SignatureAttributeType.Count;
            }
        }
        
        public void Clear() {
            this.SignatureAttributeType.Clear();
        }
        
        /// <summary>
        /// Reads the entry at index first, so an out-of-range index throws before anything changes.
        /// It then hands that entry to List.Remove and returns it.
        /// </summary>
        public SignatureAttributeType Remove(int index) {
            SignatureAttributeType result = this.SignatureAttributeType[index];
            this.SignatureAttributeType.Remove(result);
            return result;
        }
        
        /// <summary>
        /// Returns false, leaving the list unchanged, when the item is not found.
        /// </summary>
        public bool Remove(SignatureAttributeType obj) {
            return this.SignatureAttributeType.Remove(obj);
        }
        
        /// <summary>
        /// The setter stores the caller's list reference as is, so later changes made through
        /// either reference are seen by both.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public System.Collections.Generic.List<SignatureAttributeType> SignatureAttributeType {
            get {
                if ((this.__SignatureAttributeType == null)) {
                    this.__SignatureAttributeType = new System.Collections.Generic.List<SignatureAttributeType>();
                }
                return this.__SignatureAttributeType;
            }
            set {
                this.__SignatureAttributeType = value;
            }
        }
        
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// A name and display-text pair, both strings. Either one is omitted from the XML while it is
    /// null.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="SignatureAttributeType")]
    public class SignatureAttributeType : System.ComponentModel.INotifyPropertyChanged {
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Name", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __Name;
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="DisplayText", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __DisplayText;
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string Name {
            get {
                return this.__Name;
            }
            set {
                this.__Name = value;
                this.RaisePropertyChanged("Name");
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string DisplayText {
            get {
                return this.__DisplayText;
            }
            set {
                this.__DisplayText = value;
                this.RaisePropertyChanged("DisplayText");
            }
        }
        
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// String collection wrapper whose entries are each written as an element named "string". It
    /// follows the same pattern as ArrayOfSignatureAttributeType, with the inner list created
    /// lazily by the _string property.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="ArrayOfString")]
    public class ArrayOfString : System.ComponentModel.INotifyPropertyChanged {
        
        /// <summary>
        /// IsNullable is true, so a null string entry is written as a nil element rather than being
        /// skipped.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(typeof(string), ElementName="string", IsNullable=true, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public System.Collections.Generic.List<string> ___string;
        
        [System.Runtime.InteropServices.DispId(-4)]
        public System.Collections.IEnumerator GetEnumerator() {
            return this._string.GetEnumerator();
        }
        
        public void Add(string obj) {
            this._string.Add(obj);
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string this[int index] {
            get {
                return this._string[index];
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int Count {
            get {
                return this._string.Count;
            }
        }
        
        public void Clear() {
            this._string.Clear();
        }
        
        /// <summary>
        /// A bad index throws from the List indexer before any removal. Otherwise the string read
        /// at that index is passed to List.Remove and returned.
        /// </summary>
        public string Remove(int index) {
            string result = this._string[index];
            this._string.Remove(result);
            return result;
        }
        
        /// <summary>
        /// Uses the List's default string equality, which is ordinal and case-sensitive, and
        /// returns false when no entry matches.
        /// </summary>
        public bool Remove(string obj) {
            return this._string.Remove(obj);
        }
        
        /// <summary>
        /// The element name comes from the XmlElement on ___string, not from this property's name,
        /// because the property is marked XmlIgnore.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public System.Collections.Generic.List<string> _string {
            get {
                if ((this.___string == null)) {
                    this.___string = new System.Collections.Generic.List<string>();
                }
                return this.___string;
            }
            set {
                this.___string = value;
            }
        }
        
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Wraps one TerminalDisplayItems list. Reading the property creates it, so an empty list
    /// element will then appear in the XML.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="TerminalItemListDisplayType")]
    public class TerminalItemListDisplayType : System.ComponentModel.INotifyPropertyChanged {
        
        [System.Xml.Serialization.XmlElementAttribute(typeof(ArrayOfTerminalDisplayItemType), ElementName="TerminalDisplayItems", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public ArrayOfTerminalDisplayItemType __TerminalDisplayItems;
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ArrayOfTerminalDisplayItemType TerminalDisplayItems {
            get {
                if ((this.__TerminalDisplayItems == null)) {
                    this.__TerminalDisplayItems = new ArrayOfTerminalDisplayItemType();
                }
                return this.__TerminalDisplayItems;
            }
            set {
                this.__TerminalDisplayItems = value;
            }
        }
        
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Collection wrapper for terminal display items, with entries written inline as
    /// TerminalDisplayItemType elements and the list created on first use.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="ArrayOfTerminalDisplayItemType")]
    public class ArrayOfTerminalDisplayItemType : System.ComponentModel.INotifyPropertyChanged {
        
        /// <summary>
        /// Null entries are written as nil elements, as in the other nullable list wrappers.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(typeof(TerminalDisplayItemType), ElementName="TerminalDisplayItemType", IsNullable=true, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public System.Collections.Generic.List<TerminalDisplayItemType> __TerminalDisplayItemType;
        
        [System.Runtime.InteropServices.DispId(-4)]
        public System.Collections.IEnumerator GetEnumerator() {
            return this.TerminalDisplayItemType.GetEnumerator();
        }
        
        public void Add(TerminalDisplayItemType obj) {
            this.TerminalDisplayItemType.Add(obj);
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public TerminalDisplayItemType this[int index] {
            get {
                return this.TerminalDisplayItemType[index];
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int Count {
            get {
                return this.TerminalDisplayItemType.Count;
            }
        }
        
        public void Clear() {
            this.TerminalDisplayItemType.Clear();
        }
        
        /// <summary>
        /// Throws for an index outside 0 to Count-1. Otherwise it removes the item read at that
        /// index through List.Remove and returns it.
        /// </summary>
        public TerminalDisplayItemType Remove(int index) {
            TerminalDisplayItemType result = this.TerminalDisplayItemType[index];
            this.TerminalDisplayItemType.Remove(result);
            return result;
        }
        
        public bool Remove(TerminalDisplayItemType obj) {
            return this.TerminalDisplayItemType.Remove(obj);
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public System.Collections.Generic.List<TerminalDisplayItemType> TerminalDisplayItemType {
            get {
                if ((this.__TerminalDisplayItemType == null)) {
                    this.__TerminalDisplayItemType = new System.Collections.Generic.List<TerminalDisplayItemType>();
                }
                return this.__TerminalDisplayItemType;
            }
            set {
                this.__TerminalDisplayItemType = value;
            }
        }
        
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// One display line: an integer quantity, a description string and a double price. The two
    /// numeric values each have a Specified flag.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="TerminalDisplayItemType")]
    public class TerminalDisplayItemType : System.ComponentModel.INotifyPropertyChanged {
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Quantity", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="int")]
        public int __Quantity;
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __QuantitySpecified;
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Description", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __Description;
        
        /// <summary>
        /// A double written in XML schema form, for example 12.5 becomes "12.5". It is subject to
        /// the usual binary floating-point rounding, for example 0.1 is stored only approximately.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Price", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="double")]
        public double __Price;
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __PriceSpecified;
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int Quantity {
            get {
                return this.__Quantity;
            }
            set {
                this.__Quantity = value;
                this.__QuantitySpecified = true;
                this.RaisePropertyChanged("Quantity");
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string Description {
            get {
                return this.__Description;
            }
            set {
                this.__Description = value;
                this.RaisePropertyChanged("Description");
            }
        }
        
        /// <summary>
        /// Setting Price marks it specified, so even a price of 0 is written.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public double Price {
            get {
                return this.__Price;
            }
            set {
                this.__Price = value;
                this.__PriceSpecified = true;
                this.RaisePropertyChanged("Price");
            }
        }
        
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Both numeric flags start true. An item that only gets Description = "X" therefore
        /// serializes with Quantity 0 and Price 0, and a caller must clear a flag to omit that
        /// element.
        /// </summary>
        public TerminalDisplayItemType() {
            this.__QuantitySpecified = true;
            this.__PriceSpecified = true;
        }
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Debit settings: an AllowDebit flag, guarded by a Specified field, and a list of integer
    /// cashback amounts.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="TerminalDebitConfigurationType")]
    public class TerminalDebitConfigurationType : System.ComponentModel.INotifyPropertyChanged {
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="AllowDebit", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="boolean")]
        public bool __AllowDebit;
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __AllowDebitSpecified;
        
        /// <summary>
        /// Written as a CashbackAmounts element with one "int" child per amount, through
        /// ArrayOfInt. It is omitted while the field is null.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(typeof(ArrayOfInt), ElementName="CashbackAmounts", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public ArrayOfInt __CashbackAmounts;
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool AllowDebit {
            get {
                return this.__AllowDebit;
            }
            set {
                this.__AllowDebit = value;
                this.__AllowDebitSpecified = true;
                this.RaisePropertyChanged("AllowDebit");
            }
        }
        
        /// <summary>
        /// Reading creates an empty ArrayOfInt, which already holds an empty list from its
        /// constructor, so callers can call Add right away.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ArrayOfInt CashbackAmounts {
            get {
                if ((this.__CashbackAmounts == null)) {
                    this.__CashbackAmounts = new ArrayOfInt();
                }
                return this.__CashbackAmounts;
            }
            set {
                this.__CashbackAmounts = value;
            }
        }
        
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// AllowDebit starts false but specified, so a new configuration writes AllowDebit as
        /// false.
        /// </summary>
        public TerminalDebitConfigurationType() {
            this.__AllowDebitSpecified = true;
        }
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    /// <summary>
    /// Integer list wrapper. Unlike the other wrappers, its members use the __int field directly
    /// rather than the lazy property, so the list must already exist before they run. Remove takes
    /// only an index, because a second Remove(int) overload would have the same signature.
    /// </summary>
    [System.Serializable()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="ArrayOfInt")]
    public class ArrayOfInt : System.ComponentModel.INotifyPropertyChanged {
        
        /// <summary>
        /// IsNullable is false, which fits because an int entry can never be null. Each value is
        /// written as its own "int" element.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(typeof(int), ElementName="int", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="int")]
        public System.Collections.Generic.List<int> __int;
        
        [System.Runtime.InteropServices.DispId(-4)]
        public System.Collections.IEnumerator GetEnumerator() {
            return this.__int.GetEnumerator();
        }
        
        /// <summary>
        /// Adds to __int directly, which relies on the constructor or the IntList getter having
        /// created the list.
        /// </summary>
        public void Add(int obj) {
            this.__int.Add(obj);
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int this[int index] {
            get {
                return this.__int[index];
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int Count {
            get {
                return this.__int.Count;
            }
        }
        
        public void Clear() {
            this.__int.Clear();
        }
        
        /// <summary>
        /// Reads the value at index, then passes that value to List.Remove and returns it. An index
        /// outside 0 to Count-1 throws ArgumentOutOfRangeException.
        /// </summary>
        public int Remove(int index) {
            int result = this.__int[index];
            this.__int.Remove(result);
            return result;
        }
        
        /// <summary>
        /// Assigning null here leaves __int null. GetEnumerator, Add, the indexer, Count, Clear and
        /// Remove then throw NullReferenceException until IntList is read again, because only this
        /// getter recreates the list.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public System.Collections.Generic.List<int> IntList {
            get {
                if ((this.__int == null)) {
                    this.__int = new System.Collections.Generic.List<int>();
                }
                return this.__int;
            }
            set {
                this.__int = value;
            }
        }
        
        [field: System.NonSerialized()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Creates the list up front because the other members read __int without a null check.
        /// XmlSerializer also runs this constructor before filling in the values.
        /// </summary>
        public ArrayOfInt() {
            this.__int = new System.Collections.Generic.List<int>();
        }
        private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
}

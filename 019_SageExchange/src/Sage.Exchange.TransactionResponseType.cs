/*
 * Models the result of one payment transaction: authorization, AVS and CVV results, identifiers,
 * amounts, card and customer details, entry mode, currency and signature data. XmlSerializer reads
 * and writes only the public double-underscore fields, each mapped to a qualified element named as
 * its property. The properties are XmlIgnore wrappers that store the field and then raise
 * PropertyChanged. The five value-type members and TransactionPaymentType each have a bool
 * Specified flag that the constructor sets to true, and their setters set it again, so those
 * elements are written unless a flag is cleared directly.
 */
namespace Sage.Exchange {
    using System.Xml.Serialization;
    
    
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="TransactionResponseType")]
    public class TransactionResponseType : object, System.ComponentModel.INotifyPropertyChanged {
        
        /// <summary>
        /// Every string field here uses IsNullable false, so a null one is omitted from the XML and
        /// a set one is written as its text. This class never parses or checks these strings.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="AuthCode", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __AuthCode;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="AVSResult", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __AVSResult;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="CVVResult", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __CVVResult;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="VANReference", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __VANReference;
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="TransactionID", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __TransactionID;

        /// <summary>
        /// Kept as a string, so text such as 0042 keeps its leading zero instead of becoming the
        /// number 42.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Last4", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __Last4;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="PaymentDescription", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __PaymentDescription;

        /// <summary>
        /// DataType double makes XmlSerializer format the value culture-independently. For example,
        /// 12.5 goes out as &lt;Amount&gt;12.5&lt;/Amount&gt; whatever the machine's culture is.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Amount", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="double")]
        public double __Amount;

        /// <summary>
        /// XmlSerializer links this flag to __Amount by name and writes Amount only while it is
        /// true. Because the constructor sets it, an amount never assigned still goes out as 0.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __AmountSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="PaymentTypeID", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __PaymentTypeID;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="Reference1", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __Reference1;
        
        /// <summary>
        /// Held as plain text with DataType string, so the date is passed through as received, with
        /// no date parsing or time-zone change here.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="TransactionDate", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __TransactionDate;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="AuxiliaryData", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __AuxiliaryData;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="EntryMode", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __EntryMode;

        /// <summary>
        /// TaxAmount and ShippingAmount follow the same pattern as Amount: a double field paired
        /// with a Specified flag that starts true.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="TaxAmount", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="double")]
        public double __TaxAmount;
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __TaxAmountSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="ShippingAmount", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="double")]
        public double __ShippingAmount;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __ShippingAmountSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="CustomerNumber", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __CustomerNumber;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="ACHTransactionClass", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __ACHTransactionClass;

        /// <summary>
        /// Declared with a Specified flag like the numeric members, and the constructor turns that
        /// flag on as well.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="TransactionPaymentType", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public TransactionPaymentType __TransactionPaymentType;
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __TransactionPaymentTypeSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="CashbackAmount", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="double")]
        public double __CashbackAmount;

        /// <summary>
        /// Like the other flags, XmlIgnore keeps it out of the XML; it only decides whether
        /// __CashbackAmount is emitted.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __CashbackAmountSpecified;

        /// <summary>
        /// DataType boolean writes true or false. Because the constructor sets the flag, a card
        /// never marked is written as false rather than left out.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="FSACard", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="boolean")]
        public bool __FSACard;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool __FSACardSpecified;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="NetworkID", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __NetworkID;
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="CardExpirationDate", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __CardExpirationDate;

        [System.Xml.Serialization.XmlElementAttribute(ElementName="CurrencyCode", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __CurrencyCode;
        
        /// <summary>
        /// The signature data travels as plain string text; this class stores whatever it is given
        /// and does no encoding or decoding.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="SignatureImageData", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __SignatureImageData;
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="SignatureFormat", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
        public string __SignatureFormat;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string AuthCode {
            get {
                return this.__AuthCode;
            }
            set {
                // The field is stored before the event fires, so handlers that read AuthCode back
                // see the new value. The event fires on every assignment, even one that leaves the
                // value unchanged.
                this.__AuthCode = value;
                RaisePropertyChanged("AuthCode");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string AVSResult {
            get {
                return this.__AVSResult;
            }
            set {
                this.__AVSResult = value;
                RaisePropertyChanged("AVSResult");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string CVVResult {
            get {
                return this.__CVVResult;
            }
            set {
                this.__CVVResult = value;
                RaisePropertyChanged("CVVResult");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string VANReference {
            get {
                return this.__VANReference;
            }
            set {
                this.__VANReference = value;
                RaisePropertyChanged("VANReference");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string TransactionID {
            get {
                return this.__TransactionID;
            }
            set {
                this.__TransactionID = value;
                RaisePropertyChanged("TransactionID");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string Last4 {
            get {
                return this.__Last4;
            }
            set {
                this.__Last4 = value;
                RaisePropertyChanged("Last4");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string PaymentDescription {
            get {
                return this.__PaymentDescription;
            }
            set {
                this.__PaymentDescription = value;
                RaisePropertyChanged("PaymentDescription");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public double Amount {
            get {
                return this.__Amount;
            }
            set {
                this.__Amount = value;
                // Turning the flag back on here means an amount hidden by clearing
                // __AmountSpecified is written again after any assignment, including one of 0.
                this.__AmountSpecified = true;
                RaisePropertyChanged("Amount");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string PaymentTypeID {
            get {
                return this.__PaymentTypeID;
            }
            set {
                this.__PaymentTypeID = value;
                RaisePropertyChanged("PaymentTypeID");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string Reference1 {
            get {
                return this.__Reference1;
            }
            set {
                this.__Reference1 = value;
                RaisePropertyChanged("Reference1");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string TransactionDate {
            get {
                return this.__TransactionDate;
            }
            set {
                this.__TransactionDate = value;
                RaisePropertyChanged("TransactionDate");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string AuxiliaryData {
            get {
                return this.__AuxiliaryData;
            }
            set {
                this.__AuxiliaryData = value;
                RaisePropertyChanged("AuxiliaryData");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string EntryMode {
            get {
                return this.__EntryMode;
            }
            set {
                this.__EntryMode = value;
                RaisePropertyChanged("EntryMode");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public double TaxAmount {
            get {
                return this.__TaxAmount;
            }
            set {
                this.__TaxAmount = value;
                // Same order as Amount: value, then flag, then event, so listeners never see a tax
                // value that is not marked for output.
                this.__TaxAmountSpecified = true;
                RaisePropertyChanged("TaxAmount");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public double ShippingAmount {
            get {
                return this.__ShippingAmount;
            }
            set {
                this.__ShippingAmount = value;
                // Assigning ShippingAmount restores its element even after
                // __ShippingAmountSpecified was set to false directly.
                this.__ShippingAmountSpecified = true;
                RaisePropertyChanged("ShippingAmount");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string CustomerNumber {
            get {
                return this.__CustomerNumber;
            }
            set {
                this.__CustomerNumber = value;
                RaisePropertyChanged("CustomerNumber");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string ACHTransactionClass {
            get {
                return this.__ACHTransactionClass;
            }
            set {
                this.__ACHTransactionClass = value;
                RaisePropertyChanged("ACHTransactionClass");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public TransactionPaymentType TransactionPaymentType {
            get {
                return this.__TransactionPaymentType;
            }
            set {
                this.__TransactionPaymentType = value;
                // The flag is set on every assignment, even when the assigned value equals the
                // current one.
                this.__TransactionPaymentTypeSpecified = true;
                RaisePropertyChanged("TransactionPaymentType");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public double CashbackAmount {
            get {
                return this.__CashbackAmount;
            }
            set {
                this.__CashbackAmount = value;
                this.__CashbackAmountSpecified = true;
                RaisePropertyChanged("CashbackAmount");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool FSACard {
            get {
                return this.__FSACard;
            }
            set {
                this.__FSACard = value;
                // Example: FSACard = false stores false and marks it specified, and the XML then
                // carries <FSACard>false</FSACard>.
                this.__FSACardSpecified = true;
                RaisePropertyChanged("FSACard");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string NetworkID {
            get {
                return this.__NetworkID;
            }
            set {
                this.__NetworkID = value;
                RaisePropertyChanged("NetworkID");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string CardExpirationDate {
            get {
                return this.__CardExpirationDate;
            }
            set {
                this.__CardExpirationDate = value;
                RaisePropertyChanged("CardExpirationDate");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string CurrencyCode {
            get {
                return this.__CurrencyCode;
            }
            set {
                this.__CurrencyCode = value;
                RaisePropertyChanged("CurrencyCode");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string SignatureImageData {
            get {
                return this.__SignatureImageData;
            }
            set {
                this.__SignatureImageData = value;
                RaisePropertyChanged("SignatureImageData");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string SignatureFormat {
            get {
                return this.__SignatureFormat;
            }
            set {
                // Like every string property here, it has no Specified flag, so setting it to null
                // is enough to leave the element out.
                this.__SignatureFormat = value;
                RaisePropertyChanged("SignatureFormat");
            }
        }
        
        /// <summary>
        /// Example: a new TransactionResponseType serialized with only AuthCode set writes
        /// AuthCode, then Amount, TaxAmount, ShippingAmount and CashbackAmount as 0 and FSACard as
        /// false, while the unset strings are omitted.
        /// </summary>
        public TransactionResponseType() {
            this.__AmountSpecified = true;
            this.__TaxAmountSpecified = true;
            this.__ShippingAmountSpecified = true;
            this.__TransactionPaymentTypeSpecified = true;
            this.__CashbackAmountSpecified = true;
            this.__FSACardSpecified = true;
        }
        
        /// <summary>
        /// NonSerialized on the event's backing field keeps subscribers out of binary serialization
        /// of the response.
        /// </summary>
        [field: System.NonSerializedAttribute()]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        /// <summary>
        /// Copying the delegate to a local means the null check and the call use the same instance,
        /// so a handler removed on another thread in between cannot cause a null invocation.
        /// </summary>
        private void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
}

/*
 * Maps the response XML of an exchange into object graphs that XmlSerializer can read and write.
 * Response_v1 is the root and holds one child slot per kind of response;
 * ArrayOfPaymentResponseType wraps a list of PaymentResponseType, and each of those nests
 * ResponseType, VaultResponseType, RecurringResponseType and further payment parts. Each class
 * exposes the same data twice: public double-underscore fields carry the XML attributes and are
 * what the serializer reads and writes, while the XmlIgnore properties of the same name wrap those
 * fields for code. Object-typed properties create an empty child on first read. String properties
 * store the value and then raise PropertyChanged.
 */
namespace Sage.Exchange
{

    /// <summary>
    /// Root element of a response. Each slot below is a separate optional child element, so one
    /// document can carry several kinds of response side by side. A slot whose field is still null
    /// at serialization time is left out of the output.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "Response_v1")]
    [System.Serializable]
    [System.Xml.Serialization.XmlRootAttribute(ElementName = "Response_v1", IsNullable = false)]
    public class Response_v1 : System.ComponentModel.INotifyPropertyChanged
    {

        /// <summary>
        /// The serializer binds to these public fields, not to the properties further down. A field
        /// left null produces no element, because IsNullable is false. Missing elements in the
        /// input leave the field null after deserializing.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(typeof(ArrayOfPaymentResponseType), ElementName = "PaymentResponses", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public ArrayOfPaymentResponseType __PaymentResponses;

        [System.Xml.Serialization.XmlElementAttribute(typeof(BatchResponseType), ElementName = "BatchResponse", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public BatchResponseType __BatchResponse;

        [System.Xml.Serialization.XmlElementAttribute(typeof(ArrayOfTransactionStatusQueryResponseType), ElementName = "TransactionStatusQueryResponses", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public ArrayOfTransactionStatusQueryResponseType __TransactionStatusQueryResponses;

        [System.Xml.Serialization.XmlElementAttribute(typeof(ArrayOfRecurringStatusQueryResponseType), ElementName = "RecurringStatusQueryResponses", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public ArrayOfRecurringStatusQueryResponseType __RecurringStatusQueryResponses;

        [System.Xml.Serialization.XmlElementAttribute(typeof(VaultStatusQueryResponseType), ElementName = "VaultStatusQueryResponse", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public VaultStatusQueryResponseType __VaultStatusQueryResponse;

        [System.Xml.Serialization.XmlElementAttribute(typeof(VaultResponseType), ElementName = "VaultResponse", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public VaultResponseType __VaultResponse;

        [System.Xml.Serialization.XmlElementAttribute(typeof(VaultAccountResponseType), ElementName = "VaultAccountResponse", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public VaultAccountResponseType __VaultAccountResponse;

        [System.Xml.Serialization.XmlElementAttribute(typeof(AccountQueryResponseType), ElementName = "AccountQueryResponse", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public AccountQueryResponseType __AccountQueryResponse;

        [System.Xml.Serialization.XmlElementAttribute(typeof(TerminalItemListDisplayResponseType), ElementName = "TerminalItemListDisplayResponse", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public TerminalItemListDisplayResponseType __TerminalItemListDisplayResponse;

        [System.Xml.Serialization.XmlElementAttribute(typeof(HealthcareSignatureResponseType), ElementName = "HealthcareSignatureResponse", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public HealthcareSignatureResponseType __HealthcareSignatureResponse;

        /// <summary>
        /// Reading this property is not side-effect free. When the field is null, the getter stores
        /// a new empty ArrayOfPaymentResponseType in it, so a later serialization emits an empty
        /// PaymentResponses element. To test whether the element was present, check
        /// __PaymentResponses for null instead of reading the property.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ArrayOfPaymentResponseType PaymentResponses
        {
            get
            {
                if ((this.__PaymentResponses == null))
                {
                    this.__PaymentResponses = new ArrayOfPaymentResponseType();
                }

                return this.__PaymentResponses;
            }
            // Assigning null clears the slot so it is omitted from XML. The next read of the
            // getter then puts a fresh empty instance back in place. The setter raises no
            // PropertyChanged, which holds for every object-typed property in these classes.
            set
            {
                this.__PaymentResponses = value;
            }
        }

        /// <summary>
        /// Same lazy pattern as PaymentResponses: the first read creates and stores an empty
        /// BatchResponseType, after which the element is serialized even if nothing was set on it.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public BatchResponseType BatchResponse
        {
            get
            {
                if ((this.__BatchResponse == null))
                {
                    this.__BatchResponse = new BatchResponseType();
                }

                return this.__BatchResponse;
            }
            set
            {
                this.__BatchResponse = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ArrayOfTransactionStatusQueryResponseType TransactionStatusQueryResponses
        {
            get
            {
                if ((this.__TransactionStatusQueryResponses == null))
                {
                    this.__TransactionStatusQueryResponses = new ArrayOfTransactionStatusQueryResponseType();
                }

                return this.__TransactionStatusQueryResponses;
            }
            set
            {
                this.__TransactionStatusQueryResponses = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ArrayOfRecurringStatusQueryResponseType RecurringStatusQueryResponses
        {
            get
            {
                if ((this.__RecurringStatusQueryResponses == null))
                {
                    this.__RecurringStatusQueryResponses = new ArrayOfRecurringStatusQueryResponseType();
                }

                return this.__RecurringStatusQueryResponses;
            }
            set
            {
                this.__RecurringStatusQueryResponses = value;
            }
        }

        /// <summary>
        /// Lazy creation applies to every slot here, so code that reads several properties to
        /// inspect them can leave several empty elements behind in the serialized output.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public VaultStatusQueryResponseType VaultStatusQueryResponse
        {
            get
            {
                if ((this.__VaultStatusQueryResponse == null))
                {
                    this.__VaultStatusQueryResponse = new VaultStatusQueryResponseType();
                }

                return this.__VaultStatusQueryResponse;
            }
            set
            {
                this.__VaultStatusQueryResponse = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public VaultResponseType VaultResponse
        {
            get
            {
                if ((this.__VaultResponse == null))
                {
                    this.__VaultResponse = new VaultResponseType();
                }

                return this.__VaultResponse;
            }
            set
            {
                this.__VaultResponse = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public VaultAccountResponseType VaultAccountResponse
        {
            get
            {
                if ((this.__VaultAccountResponse == null))
                {
                    this.__VaultAccountResponse = new VaultAccountResponseType();
                }

                return this.__VaultAccountResponse;
            }
            set
            {
                this.__VaultAccountResponse = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public AccountQueryResponseType AccountQueryResponse
        {
            get
            {
                if ((this.__AccountQueryResponse == null))
                {
                    this.__AccountQueryResponse = new AccountQueryResponseType();
                }

                return this.__AccountQueryResponse;
            }
            set
            {
                this.__AccountQueryResponse = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public TerminalItemListDisplayResponseType TerminalItemListDisplayResponse
        {
            get
            {
                if ((this.__TerminalItemListDisplayResponse == null))
                {
                    this.__TerminalItemListDisplayResponse = new TerminalItemListDisplayResponseType();
                }

                return this.__TerminalItemListDisplayResponse;
            }
            set
            {
                this.__TerminalItemListDisplayResponse = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public HealthcareSignatureResponseType HealthcareSignatureResponse
        {
            get
            {
                if ((this.__HealthcareSignatureResponse == null))
                {
                    this.__HealthcareSignatureResponse = new HealthcareSignatureResponseType();
                }

                return this.__HealthcareSignatureResponse;
            }
            set
            {
                this.__HealthcareSignatureResponse = value;
            }
        }

        /// <summary>
        /// Creates an instance with every field null, so serializing it straight away yields only
        /// the bare root element. The serializer also needs this public parameterless constructor.
        /// </summary>
        public Response_v1()
        {
        }

        /// <summary>
        /// [field: NonSerialized] keeps subscribers out of binary serialization, which
        /// [Serializable] would otherwise try to include. XmlSerializer does not write events at
        /// all.
        /// </summary>
        [field: System.NonSerialized]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Copies the delegate to a local before the null check. Without the copy, a handler
        /// removed on another thread between the check and the call could leave a null delegate to
        /// invoke. The sender passed is this instance and the argument carries the given property
        /// name.
        /// </summary>
        private void RaisePropertyChanged(string propertyName)
        {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null))
            {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }



    /// <summary>
    /// Wraps a list of PaymentResponseType behind list-like members, all of which go through the
    /// lazy PaymentResponseType property. The list is therefore created on first use, and calls
    /// such as Count or Clear never meet a null list.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "ArrayOfPaymentResponseType")]
    [System.Serializable()]
    public class ArrayOfPaymentResponseType : System.ComponentModel.INotifyPropertyChanged
    {

        /// <summary>
        /// Because this is a List with XmlElement, each item is written as a sibling
        /// PaymentResponseType element directly inside this type's element, with no extra wrapper
        /// element. IsNullable is true, so a null item is written as an empty element marked
        /// xsi:nil.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(typeof(PaymentResponseType), ElementName = "PaymentResponseType", IsNullable = true, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public System.Collections.Generic.List<PaymentResponseType> __PaymentResponseType;

        /// <summary>
        /// DispId -4 is the COM slot for a collection enumerator, which lets COM clients iterate
        /// the items. The enumerator comes from the underlying List, so the list must not be
        /// changed while it is being enumerated.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(-4)]
        public System.Collections.IEnumerator GetEnumerator()
        {
            return this.PaymentResponseType.GetEnumerator();
        }

        /// <summary>
        /// Appends to the end of the list. Null and duplicate references are both accepted, and a
        /// null entry serializes as a nil element.
        /// </summary>
        public void Add(PaymentResponseType obj)
        {
            this.PaymentResponseType.Add(obj);
        }

        /// <summary>
        /// Read-only indexer over the list. An index below 0 or at or above Count throws
        /// ArgumentOutOfRangeException from List. XmlIgnore keeps the indexer out of the XML.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public PaymentResponseType this[int index]
        {
            get
            {
                return this.PaymentResponseType[index];
            }
        }

        /// <summary>
        /// Reading Count on a fresh instance creates the empty list as a side effect and returns 0.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int Count
        {
            get
            {
                return this.PaymentResponseType.Count;
            }
        }

        /// <summary>
        /// Empties the existing list in place rather than replacing it, so any code that holds the
        /// list from the PaymentResponseType property sees it become empty too.
        /// </summary>
        public void Clear()
        {
            this.PaymentResponseType.Clear();
        }

        /// <summary>
        /// Looks up the item at the given index, which throws for an out-of-range index, and then
        /// removes it by value. List.Remove takes the first equal element. If the same object also
        /// sits at a lower index, that earlier copy is the one removed: with items [a, b, a],
        /// Remove(2) returns a and leaves [b, a].
        /// </summary>
        public PaymentResponseType Remove(int index)
        {
            PaymentResponseType result;
            result = this.PaymentResponseType[index];
            this.PaymentResponseType.Remove(result);
            return result;
        }

        /// <summary>
        /// Returns false, and leaves the list as it was, when no element equals obj.
        /// </summary>
        public bool Remove(PaymentResponseType obj)
        {
            return this.PaymentResponseType.Remove(obj);
        }

        /// <summary>
        /// Lazy accessor that every member above relies on. The setter stores the caller's list
        /// itself rather than a copy, so later changes through either reference are visible to
        /// both. Setting null simply lets the next access create a new empty list.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public System.Collections.Generic.List<PaymentResponseType> PaymentResponseType
        {
            get
            {
                if ((this.__PaymentResponseType == null))
                {
                    this.__PaymentResponseType = new System.Collections.Generic.List<PaymentResponseType>();
                }

                return this.__PaymentResponseType;
            }
            set
            {
                this.__PaymentResponseType = value;
            }
        }

        public ArrayOfPaymentResponseType()
        {
        }

        [field: System.NonSerialized]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        private void RaisePropertyChanged(string propertyName)
        {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null))
            {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// One payment result. Each nested part is an optional child element, written only when its
    /// field is non-null. The object-typed properties create empty parts on first read, in the same
    /// way as in Response_v1.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "PaymentResponseType")]
    [System.Serializable()]
    public class PaymentResponseType : System.ComponentModel.INotifyPropertyChanged
    {

        /// <summary>
        /// The outcome status for the payment is held in a ResponseType. VaultResponseType below
        /// has a Response slot of this same type.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(typeof(ResponseType), ElementName = "Response", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public ResponseType __Response;

        [System.Xml.Serialization.XmlElementAttribute(typeof(VaultResponseType), ElementName = "VaultResponse", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public VaultResponseType __VaultResponse;

        [System.Xml.Serialization.XmlElementAttribute(typeof(RecurringResponseType), ElementName = "RecurringResponse", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public RecurringResponseType __RecurringResponse;

        [System.Xml.Serialization.XmlElementAttribute(typeof(TransactionResponseType), ElementName = "TransactionResponse", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public TransactionResponseType __TransactionResponse;

        /// <summary>
        /// Customer and ShippingRecipient share the PersonType class but are separate fields under
        /// different element names. Filling one never fills the other.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(typeof(PersonType), ElementName = "Customer", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public PersonType __Customer;

        [System.Xml.Serialization.XmlElementAttribute(typeof(PersonType), ElementName = "ShippingRecipient", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public PersonType __ShippingRecipient;

        [System.Xml.Serialization.XmlElementAttribute(typeof(ReceiptType), ElementName = "Receipt", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public ReceiptType __Receipt;

        [System.Xml.Serialization.XmlElementAttribute(typeof(EmvResponseType), ElementName = "EmvResponse", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public EmvResponseType __EmvResponse;

        public PaymentResponseType()
        {
        }

        /// <summary>
        /// The first read stores a new empty ResponseType, so a Response element is then serialized
        /// even if none of its strings were set.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ResponseType Response
        {
            get
            {
                if ((this.__Response == null))
                {
                    this.__Response = new ResponseType();
                }

                return this.__Response;
            }
            set
            {
                this.__Response = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public VaultResponseType VaultResponse
        {
            get
            {
                if ((this.__VaultResponse == null))
                {
                    this.__VaultResponse = new VaultResponseType();
                }

                return this.__VaultResponse;
            }
            set
            {
                this.__VaultResponse = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public RecurringResponseType RecurringResponse
        {
            get
            {
                if ((this.__RecurringResponse == null))
                {
                    this.__RecurringResponse = new RecurringResponseType();
                }

                return this.__RecurringResponse;
            }
            set
            {
                this.__RecurringResponse = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public TransactionResponseType TransactionResponse
        {
            get
            {
                if ((this.__TransactionResponse == null))
                {
                    this.__TransactionResponse = new TransactionResponseType();
                }

                return this.__TransactionResponse;
            }
            set
            {
                this.__TransactionResponse = value;
            }
        }

        /// <summary>
        /// As with Response, reading Customer to check for a value creates and stores an empty
        /// PersonType. Test __Customer for null to find out whether the element was present.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public PersonType Customer
        {
            get
            {
                if ((this.__Customer == null))
                {
                    this.__Customer = new PersonType();
                }

                return this.__Customer;
            }
            set
            {
                this.__Customer = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public PersonType ShippingRecipient
        {
            get
            {
                if ((this.__ShippingRecipient == null))
                {
                    this.__ShippingRecipient = new PersonType();
                }

                return this.__ShippingRecipient;
            }
            set
            {
                this.__ShippingRecipient = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ReceiptType Receipt
        {
            get
            {
                if ((this.__Receipt == null))
                {
                    this.__Receipt = new ReceiptType();
                }

                return this.__Receipt;
            }
            set
            {
                this.__Receipt = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public EmvResponseType EmvResponse
        {
            get
            {
                if ((this.__EmvResponse == null))
                {
                    this.__EmvResponse = new EmvResponseType();
                }

                return this.__EmvResponse;
            }
            set
            {
                this.__EmvResponse = value;
            }
        }
        /// <summary>
        /// Excluded from binary serialization like the other events here. The object-typed setters
        /// in this class never raise it.
        /// </summary>
        [field: System.NonSerialized]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        private void RaisePropertyChanged(string propertyName)
        {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null))
            {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// Plain status record made of three string elements. Unlike the object-typed slots, these
    /// properties do no lazy creation: a getter returns null when the element was absent.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "ResponseType")]
    [System.Serializable()]
    public class ResponseType : System.ComponentModel.INotifyPropertyChanged
    {

        /// <summary>
        /// DataType "string" writes the value as text. A null value omits the element rather than
        /// writing an empty one, because IsNullable is false.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "ResponseIndicator", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __ResponseIndicator;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "ResponseCode", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __ResponseCode;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "ResponseMessage", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __ResponseMessage;

        public ResponseType()
        {
        }

        /// <summary>
        /// Returns the stored string as it is, with no default, so a caller must allow for null
        /// when the element was missing from the XML.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string ResponseIndicator
        {
            get
            {
                return this.__ResponseIndicator;
            }
            // Stores the value first and raises the event second, so a handler that reads
            // ResponseIndicator sees the new value. There is no equality check, which means
            // assigning the same string again still raises the event.
            set
            {
                this.__ResponseIndicator = value;
                this.RaisePropertyChanged("ResponseIndicator");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string ResponseCode
        {
            get
            {
                return this.__ResponseCode;
            }
            // Same store-then-notify order. The property name passed to the event matches the
            // property exactly, which binding code depends on.
            set
            {
                this.__ResponseCode = value;
                this.RaisePropertyChanged("ResponseCode");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string ResponseMessage
        {
            get
            {
                return this.__ResponseMessage;
            }
            set
            {
                this.__ResponseMessage = value;
                this.RaisePropertyChanged("ResponseMessage");
            }
        }
        [field: System.NonSerialized]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Invokes the handler from a local copy, the same pattern as in Response_v1. Here the
        /// string setters above actually call it.
        /// </summary>
        private void RaisePropertyChanged(string propertyName)
        {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null))
            {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// Mixes the two property styles found in this document. Response is lazily created and raises
    /// no notification, while the five string properties notify on each assignment. All six are
    /// written as optional child elements.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "VaultResponseType")]
    [System.Serializable()]
    public class VaultResponseType : System.ComponentModel.INotifyPropertyChanged
    {

        [System.Xml.Serialization.XmlElementAttribute(typeof(ResponseType), ElementName = "Response", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified)]
        public ResponseType __Response;

        /// <summary>
        /// Text content is carried over as it is, with no parsing or format checks. That applies
        /// equally to ExpirationDate and Last4, which are plain strings here.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "GUID", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __GUID;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "ExpirationDate", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __ExpirationDate;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "Last4", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __Last4;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "PaymentDescription", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __PaymentDescription;

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "PaymentTypeID", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __PaymentTypeID;

        public VaultResponseType()
        {
        }

        /// <summary>
        /// The first read creates and stores an empty ResponseType, and from then on that instance
        /// will be serialized as a Response element.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ResponseType Response
        {
            get
            {
                if ((this.__Response == null))
                {
                    this.__Response = new ResponseType();
                }

                return this.__Response;
            }
            // Replacing Response sends no PropertyChanged, so listeners attached to this object
            // miss the swap. Handlers that were attached to the old ResponseType stay on the old
            // instance.
            set
            {
                this.__Response = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string GUID
        {
            get
            {
                return this.__GUID;
            }
            // Stores the value, then raises PropertyChanged with the name "GUID". Null is accepted
            // and makes the element drop out of the XML.
            set
            {
                this.__GUID = value;
                this.RaisePropertyChanged("GUID");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string ExpirationDate
        {
            get
            {
                return this.__ExpirationDate;
            }
            // Stored as text without checks, so any format arrives as it was given. A change
            // notification follows on every assignment.
            set
            {
                this.__ExpirationDate = value;
                this.RaisePropertyChanged("ExpirationDate");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string Last4
        {
            get
            {
                return this.__Last4;
            }
            set
            {
                this.__Last4 = value;
                this.RaisePropertyChanged("Last4");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string PaymentDescription
        {
            get
            {
                return this.__PaymentDescription;
            }
            set
            {
                this.__PaymentDescription = value;
                this.RaisePropertyChanged("PaymentDescription");
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string PaymentTypeID
        {
            get
            {
                return this.__PaymentTypeID;
            }
            // Same store-then-notify setter as the other strings. PaymentTypeID is kept as a
            // string, so numeric-looking values are not converted.
            set
            {
                this.__PaymentTypeID = value;
                this.RaisePropertyChanged("PaymentTypeID");
            }
        }
        [field: System.NonSerialized]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        private void RaisePropertyChanged(string propertyName)
        {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null))
            {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// Carries a single RecurringID string element and raises PropertyChanged whenever that value
    /// is assigned.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "RecurringResponseType")]
    [System.Serializable()]
    public class RecurringResponseType : System.ComponentModel.INotifyPropertyChanged
    {

        [System.Xml.Serialization.XmlElementAttribute(ElementName = "RecurringID", IsNullable = false, Form = System.Xml.Schema.XmlSchemaForm.Qualified, DataType = "string")]
        public string __RecurringID;

        public RecurringResponseType()
        {
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string RecurringID
        {
            get
            {
                return this.__RecurringID;
            }
            // Stores the value and then raises the event on every assignment, even when the same
            // value is set again. Null removes the element from the serialized output.
            set
            {
                this.__RecurringID = value;
                this.RaisePropertyChanged("RecurringID");
            }
        }
        [field: System.NonSerialized]
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Uses the local copy of the delegate so that a concurrent unsubscribe cannot cause a null
        /// invoke. The event is raised only when at least one handler is attached.
        /// </summary>
        private void RaisePropertyChanged(string propertyName)
        {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null))
            {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
}

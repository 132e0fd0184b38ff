/*
 * Declares XML-serializable data classes for query results: transaction status, recurring status,
 * vault status, vault account and account queries, plus wrapper classes that hold lists of those
 * results. XmlSerializer reads and writes the public double-underscore fields, which carry the
 * element names and nullability. Code uses the XmlIgnore'd properties that wrap those fields
 * instead. Object-valued getters create an empty child on first read, so they never return null,
 * and that read also makes the child appear as an element the next time the object is serialized.
 * The ArrayOf wrappers create their list on first use and expose list-style Add, indexing, Count,
 * Remove, Clear and enumeration.
 */
using System;
using System.Xml.Serialization;
using System.Collections;
using System.Xml.Schema;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Collections.Generic;

namespace Sage.Exchange {
/// <summary>
/// Result of a transaction status query. It carries six optional child elements, written in field
/// order. Because each field has IsNullable=false, a null field is left out of the XML rather than
/// written as a nil element.
/// </summary>
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlTypeAttribute(TypeName="TransactionStatusQueryResponseType")]
public class TransactionStatusQueryResponseType : System.ComponentModel.INotifyPropertyChanged {
	
	/// <summary>
	/// XmlSerializer fills this field directly, bypassing the Response property. To tell whether a
	/// parsed document actually contained a Response element, test this field for null; reading the
	/// property would manufacture an empty ResponseType.
	/// </summary>
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(ResponseType), ElementName="Response", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public ResponseType __Response;
	
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(VaultResponseType), ElementName="VaultResponse", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public VaultResponseType __VaultResponse;
	
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(RecurringResponseType), ElementName="RecurringResponse", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public RecurringResponseType __RecurringResponse;
	
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(TransactionResponseType), ElementName="TransactionResponse", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public TransactionResponseType __TransactionResponse;
	
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(TransactionSettlementStatusType), ElementName="TransactionSettlementStatus", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public TransactionSettlementStatusType __TransactionSettlementStatus;
	
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(PersonType), ElementName="Customer", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public PersonType __Customer;
	
	/// <summary>
	/// The getter creates and keeps an empty ResponseType when the field is null, so reading it
	/// changes the object's serialized form. The setter stores the value as given, including null,
	/// and raises no PropertyChanged. After a null assignment, the next read builds a fresh empty
	/// instance.
	/// </summary>
	[System.Xml.Serialization.XmlIgnore()]
	public ResponseType Response {
		get {
			if ((this.__Response == null)) {
				this.__Response = new ResponseType();
			}
			return this.__Response;
		}
		set {
			this.__Response = value;
		}
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public VaultResponseType VaultResponse {
		get {
			if ((this.__VaultResponse == null)) {
				this.__VaultResponse = new VaultResponseType();
			}
			return this.__VaultResponse;
		}
		set {
			this.__VaultResponse = value;
		}
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public RecurringResponseType RecurringResponse {
		get {
			if ((this.__RecurringResponse == null)) {
				this.__RecurringResponse = new RecurringResponseType();
			}
			return this.__RecurringResponse;
		}
		set {
			this.__RecurringResponse = value;
		}
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public TransactionResponseType TransactionResponse {
		get {
			if ((this.__TransactionResponse == null)) {
				this.__TransactionResponse = new TransactionResponseType();
			}
			return this.__TransactionResponse;
		}
		set {
			this.__TransactionResponse = value;
		}
	}
	
	/// <summary>
	/// Same create-on-read behaviour as the other object properties. Reading
	/// TransactionSettlementStatus on a result that lacked the element yields a status whose four
	/// strings are all null.
	/// </summary>
	[System.Xml.Serialization.XmlIgnore()]
	public TransactionSettlementStatusType TransactionSettlementStatus {
		get {
			if ((this.__TransactionSettlementStatus == null)) {
				this.__TransactionSettlementStatus = new TransactionSettlementStatusType();
			}
			return this.__TransactionSettlementStatus;
		}
		set {
			this.__TransactionSettlementStatus = value;
		}
	}
	
	/// <summary>
	/// Like the other object properties, the setter does not notify listeners, so binding to
	/// Customer sees only whole-object replacement made through other means.
	/// </summary>
	[System.Xml.Serialization.XmlIgnore()]
	public PersonType Customer {
		get {
			if ((this.__Customer == null)) {
				this.__Customer = new PersonType();
			}
			return this.__Customer;
		}
		set {
			this.__Customer = value;
		}
	}
	
	/// <summary>
	/// The field: target puts NonSerialized on the compiler-generated delegate field behind the
	/// event, so subscribers are not carried along when this [Serializable] object is
	/// binary-serialized.
	/// </summary>
	[field:NonSerializedAttribute()]
	public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
	
	/// <summary>
	/// Reads the event field and invokes it with this object as sender; when there are no
	/// subscribers the call does nothing.
	/// </summary>
	private void RaisePropertyChanged(string propertyName) {
		if ((this.PropertyChanged != null)) {
			this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
		}
	}
}

/// <summary>
/// Settlement details for one transaction, held as four plain strings. Unlike the object-holding
/// classes, every setter here raises PropertyChanged, and nothing is created lazily.
/// </summary>
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlTypeAttribute(TypeName="TransactionSettlementStatusType")]
public class TransactionSettlementStatusType : System.ComponentModel.INotifyPropertyChanged {
	
	/// <summary>
	/// DataType="string" maps to xsd:string, so values pass through verbatim. The deserializer
	/// assigns these fields directly, so loading XML raises no PropertyChanged events.
	/// </summary>
	[System.Xml.Serialization.XmlElementAttribute(ElementName="TransactionType", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
	public string __TransactionType;
	
	[System.Xml.Serialization.XmlElementAttribute(ElementName="SettlementType", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
	public string __SettlementType;
	
	[System.Xml.Serialization.XmlElementAttribute(ElementName="SettlementDate", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
	public string __SettlementDate;
	
	[System.Xml.Serialization.XmlElementAttribute(ElementName="BatchReference", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
	public string __BatchReference;
	
	/// <summary>
	/// The getter returns the field as is, so it may be null when the element was absent. The
	/// setter stores the value before raising the event, so handlers reading the property see the
	/// new value.
	/// </summary>
	[System.Xml.Serialization.XmlIgnore()]
	public string TransactionType {
		get {
			return this.__TransactionType;
		}
		set {
			this.__TransactionType = value;
			RaisePropertyChanged("TransactionType");
		}
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public string SettlementType {
		get {
			return this.__SettlementType;
		}
		set {
			this.__SettlementType = value;
			RaisePropertyChanged("SettlementType");
		}
	}
	
	/// <summary>
	/// SettlementDate is kept as text, not DateTime, so no date parsing or format checking happens
	/// here; whatever string the XML held is returned unchanged.
	/// </summary>
	[System.Xml.Serialization.XmlIgnore()]
	public string SettlementDate {
		get {
			return this.__SettlementDate;
		}
		set {
			this.__SettlementDate = value;
			RaisePropertyChanged("SettlementDate");
		}
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public string BatchReference {
		get {
			return this.__BatchReference;
		}
		set {
			this.__BatchReference = value;
			RaisePropertyChanged("BatchReference");
		}
	}
	
	[field:NonSerializedAttribute()]
	public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
	
	private void RaisePropertyChanged(string propertyName) {
		if ((this.PropertyChanged != null)) {
			this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
		}
	}
}

/// <summary>
/// List wrapper for recurring status results. All members delegate to the list property, so the
/// list is created on first use by any of them.
/// </summary>
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlTypeAttribute(TypeName="ArrayOfRecurringStatusQueryResponseType")]
public class ArrayOfRecurringStatusQueryResponseType : System.ComponentModel.INotifyPropertyChanged {
	
	/// <summary>
	/// XmlElement on a List, rather than XmlArray, writes each item as a repeated sibling element
	/// named RecurringStatusQueryResponseType directly inside this wrapper's element, with no extra
	/// container. IsNullable=true writes a null entry as an xsi:nil element instead of dropping it,
	/// so item positions survive a round trip.
	/// </summary>
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(RecurringStatusQueryResponseType), ElementName="RecurringStatusQueryResponseType", IsNullable=true, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public System.Collections.Generic.List<RecurringStatusQueryResponseType> __RecurringStatusQueryResponseType;
	
	/// <summary>
	/// DispId -4 is the COM "new enumerator" id, which lets COM clients iterate this object. C#
	/// foreach also works through this public method, but items come back typed as object. The
	/// enumerator walks the live list, so Add or Remove during a foreach makes the next MoveNext
	/// throw InvalidOperationException.
	/// </summary>
	[System.Runtime.InteropServices.DispIdAttribute(-4)]
	public System.Collections.IEnumerator GetEnumerator() {
		return ((System.Collections.IEnumerator)(this.RecurringStatusQueryResponseType.GetEnumerator()));
	}
	
	/// <summary>
	/// Appends at the end, creating the list first if needed. Null items are accepted and are later
	/// serialized as nil elements.
	/// </summary>
	public void Add(RecurringStatusQueryResponseType obj) {
		this.RecurringStatusQueryResponseType.Add(obj);
	}
	
	/// <summary>
	/// The indexer is read-only; replace items through the list property. An index outside
	/// 0..Count-1 throws ArgumentOutOfRangeException.
	/// </summary>
	[System.Xml.Serialization.XmlIgnore()]
	public RecurringStatusQueryResponseType this[int index] {
		get {
			return this.RecurringStatusQueryResponseType[index];
		}
	}
	
	/// <summary>
	/// On a fresh wrapper this creates an empty list and returns 0, so checking Count never fails
	/// on null.
	/// </summary>
	[System.Xml.Serialization.XmlIgnore()]
	public int Count {
		get {
			return this.RecurringStatusQueryResponseType.Count;
		}
	}
	
	public void Clear() {
		this.RecurringStatusQueryResponseType.Clear();
	}
	
	/// <summary>
	/// The item is fetched before anything is removed, so a bad index throws with the list
	/// unchanged; the item is then removed by value and returned.
	/// </summary>
	public RecurringStatusQueryResponseType Remove(int index) {
		RecurringStatusQueryResponseType item = this.RecurringStatusQueryResponseType[index];
		this.RecurringStatusQueryResponseType.Remove(item);
		return item;
	}
	
	/// <summary>
	/// Returns false, leaving the list as it was, when no element equals obj.
	/// </summary>
	public bool Remove(RecurringStatusQueryResponseType obj) {
		return this.RecurringStatusQueryResponseType.Remove(obj);
	}
	
	/// <summary>
	/// The setter keeps the caller's list reference, not a copy, so later changes to that list show
	/// through this wrapper. Assigning null is allowed; the next read replaces it with a new empty
	/// list.
	/// </summary>
	[System.Xml.Serialization.XmlIgnore()]
	public System.Collections.Generic.List<RecurringStatusQueryResponseType> RecurringStatusQueryResponseType {
		get {
			if ((this.__RecurringStatusQueryResponseType == null)) {
				this.__RecurringStatusQueryResponseType = new System.Collections.Generic.List<RecurringStatusQueryResponseType>();
			}
			return this.__RecurringStatusQueryResponseType;
		}
		set {
			this.__RecurringStatusQueryResponseType = value;
		}
	}
	
	[field:NonSerializedAttribute()]
	public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
	
	private void RaisePropertyChanged(string propertyName) {
		if ((this.PropertyChanged != null)) {
			this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
		}
	}
}

/// <summary>
/// Result of a recurring status query, made of four list wrappers. Each wrapper serializes as one
/// child element (Responses, TransactionResponses, TransactionSettlementStatuses, Customers)
/// holding repeated items.
/// </summary>
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlTypeAttribute(TypeName="RecurringStatusQueryResponseType")]
public class RecurringStatusQueryResponseType : System.ComponentModel.INotifyPropertyChanged {
	
	/// <summary>
	/// As with the single-object fields, a null here means the element is omitted. Once a getter
	/// has run, an empty wrapper exists and is written as an empty element.
	/// </summary>
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(ArrayOfResponseType), ElementName="Responses", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public ArrayOfResponseType __Responses;
	
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(ArrayOfTransactionResponseType), ElementName="TransactionResponses", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public ArrayOfTransactionResponseType __TransactionResponses;
	
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(ArrayOfTransactionSettlementStatusType), ElementName="TransactionSettlementStatuses", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public ArrayOfTransactionSettlementStatusType __TransactionSettlementStatuses;
	
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(ArrayOfPersonType), ElementName="Customers", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public ArrayOfPersonType __Customers;
	
	/// <summary>
	/// Never returns null. Callers can write Responses.Add(x) without checking, at the cost of
	/// always emitting the Responses element afterwards.
	/// </summary>
	[System.Xml.Serialization.XmlIgnore()]
	public ArrayOfResponseType Responses {
		get {
			if ((this.__Responses == null)) {
				this.__Responses = new ArrayOfResponseType();
			}
			return this.__Responses;
		}
		set {
			this.__Responses = value;
		}
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public ArrayOfTransactionResponseType TransactionResponses {
		get {
			if ((this.__TransactionResponses == null)) {
				this.__TransactionResponses = new ArrayOfTransactionResponseType();
			}
			return this.__TransactionResponses;
		}
		set {
			this.__TransactionResponses = value;
		}
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public ArrayOfTransactionSettlementStatusType TransactionSettlementStatuses {
		get {
			if ((this.__TransactionSettlementStatuses == null)) {
				this.__TransactionSettlementStatuses = new ArrayOfTransactionSettlementStatusType();
			}
			return this.__TransactionSettlementStatuses;
		}
		set {
			this.__TransactionSettlementStatuses = value;
		}
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public ArrayOfPersonType Customers {
		get {
			if ((this.__Customers == null)) {
				this.__Customers = new ArrayOfPersonType();
			}
			return this.__Customers;
		}
		set {
			this.__Customers = value;
		}
	}
	
	[field:NonSerializedAttribute()]
	public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
	
	private void RaisePropertyChanged(string propertyName) {
		if ((this.PropertyChanged != null)) {
			this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
		}
	}
}

/// <summary>
/// List wrapper for general responses; each entry is written as a repeated ResponseType element.
/// </summary>
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlTypeAttribute(TypeName="ArrayOfResponseType")]
public class ArrayOfResponseType : System.ComponentModel.INotifyPropertyChanged {
	
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(ResponseType), ElementName="ResponseType", IsNullable=true, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public System.Collections.Generic.List<ResponseType> __ResponseType;
	
	/// <summary>
	/// Enumerates the live list; see the recurring wrapper for the typing and modification rules.
	/// </summary>
	[System.Runtime.InteropServices.DispIdAttribute(-4)]
	public System.Collections.IEnumerator GetEnumerator() {
		return ((System.Collections.IEnumerator)(this.ResponseType.GetEnumerator()));
	}
	
	public void Add(ResponseType obj) {
		this.ResponseType.Add(obj);
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public ResponseType this[int index] {
		get {
			return this.ResponseType[index];
		}
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public int Count {
		get {
			return this.ResponseType.Count;
		}
	}
	
	public void Clear() {
		this.ResponseType.Clear();
	}
	
	/// <summary>
	/// Example: with three items, Remove(1) returns the second item and Count drops to 2, while
	/// Remove(3) throws before anything is removed.
	/// </summary>
	public ResponseType Remove(int index) {
		ResponseType item = this.ResponseType[index];
		this.ResponseType.Remove(item);
		return item;
	}
	
	public bool Remove(ResponseType obj) {
		return this.ResponseType.Remove(obj);
	}
	
	/// <summary>
	/// Creates the list lazily and hands out the same instance each time, so callers may use it for
	/// List operations the wrapper lacks, such as Insert or Sort.
	/// </summary>
	[System.Xml.Serialization.XmlIgnore()]
	public System.Collections.Generic.List<ResponseType> ResponseType {
		get {
			if ((this.__ResponseType == null)) {
				this.__ResponseType = new System.Collections.Generic.List<ResponseType>();
			}
			return this.__ResponseType;
		}
		set {
			this.__ResponseType = value;
		}
	}
	
	[field:NonSerializedAttribute()]
	public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
	
	private void RaisePropertyChanged(string propertyName) {
		if ((this.PropertyChanged != null)) {
			this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
		}
	}
}

/// <summary>
/// List wrapper for transaction responses; each entry is written as a repeated
/// TransactionResponseType element inside the wrapper's element.
/// </summary>
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlTypeAttribute(TypeName="ArrayOfTransactionResponseType")]
public class ArrayOfTransactionResponseType : System.ComponentModel.INotifyPropertyChanged {
	
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(TransactionResponseType), ElementName="TransactionResponseType", IsNullable=true, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public System.Collections.Generic.List<TransactionResponseType> __TransactionResponseType;
	
	[System.Runtime.InteropServices.DispIdAttribute(-4)]
	public System.Collections.IEnumerator GetEnumerator() {
		return ((System.Collections.IEnumerator)(this.TransactionResponseType.GetEnumerator()));
	}
	
	public void Add(TransactionResponseType obj) {
		this.TransactionResponseType.Add(obj);
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public TransactionResponseType this[int index] {
		get {
			return this.TransactionResponseType[index];
		}
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public int Count {
		get {
			return this.TransactionResponseType.Count;
		}
	}
	
	public void Clear() {
		this.TransactionResponseType.Clear();
	}
	
	public TransactionResponseType Remove(int index) {
		TransactionResponseType item = this.TransactionResponseType[index];
		this.TransactionResponseType.Remove(item);
		return item;
	}
	
	public bool Remove(TransactionResponseType obj) {
		return this.TransactionResponseType.Remove(obj);
	}
	
	/// <summary>
	/// Same lazy creation and reference-keeping setter as the other wrappers' list properties.
	/// </summary>
	[System.Xml.Serialization.XmlIgnore()]
	public System.Collections.Generic.List<TransactionResponseType> TransactionResponseType {
		get {
			if ((this.__TransactionResponseType == null)) {
				this.__TransactionResponseType = new System.Collections.Generic.List<TransactionResponseType>();
			}
			return this.__TransactionResponseType;
		}
		set {
			this.__TransactionResponseType = value;
		}
	}
	
	[field:NonSerializedAttribute()]
	public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
	
	private void RaisePropertyChanged(string propertyName) {
		if ((this.PropertyChanged != null)) {
			this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
		}
	}
}

/// <summary>
/// List wrapper for settlement statuses; each entry is written as a TransactionSettlementStatusType
/// element, and a null entry becomes a nil element.
/// </summary>
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlTypeAttribute(TypeName="ArrayOfTransactionSettlementStatusType")]
public class ArrayOfTransactionSettlementStatusType : System.ComponentModel.INotifyPropertyChanged {
	
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(TransactionSettlementStatusType), ElementName="TransactionSettlementStatusType", IsNullable=true, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public System.Collections.Generic.List<TransactionSettlementStatusType> __TransactionSettlementStatusType;
	
	[System.Runtime.InteropServices.DispIdAttribute(-4)]
	public System.Collections.IEnumerator GetEnumerator() {
		return ((System.Collections.IEnumerator)(this.TransactionSettlementStatusType.GetEnumerator()));
	}
	
	public void Add(TransactionSettlementStatusType obj) {
		this.TransactionSettlementStatusType.Add(obj);
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public TransactionSettlementStatusType this[int index] {
		get {
			return this.TransactionSettlementStatusType[index];
		}
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public int Count {
		get {
			return this.TransactionSettlementStatusType.Count;
		}
	}
	
	public void Clear() {
		this.TransactionSettlementStatusType.Clear();
	}
	
	public TransactionSettlementStatusType Remove(int index) {
		TransactionSettlementStatusType item = this.TransactionSettlementStatusType[index];
		this.TransactionSettlementStatusType.Remove(item);
		return item;
	}
	
	public bool Remove(TransactionSettlementStatusType obj) {
		return this.TransactionSettlementStatusType.Remove(obj);
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public System.Collections.Generic.List<TransactionSettlementStatusType> TransactionSettlementStatusType {
		get {
			if ((this.__TransactionSettlementStatusType == null)) {
				this.__TransactionSettlementStatusType = new System.Collections.Generic.List<TransactionSettlementStatusType>();
			}
			return this.__TransactionSettlementStatusType;
		}
		set {
			this.__TransactionSettlementStatusType = value;
		}
	}
	
	[field:NonSerializedAttribute()]
	public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
	
	private void RaisePropertyChanged(string propertyName) {
		if ((this.PropertyChanged != null)) {
			this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
		}
	}
}

/// <summary>
/// List wrapper for people; each entry is written as a repeated PersonType element.
/// </summary>
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlTypeAttribute(TypeName="ArrayOfPersonType")]
public class ArrayOfPersonType : System.ComponentModel.INotifyPropertyChanged {
	
	/// <summary>
	/// The element name is the type name, so inside a Customers element each customer appears as
	/// PersonType, not Customer as in the single-customer field above.
	/// </summary>
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(PersonType), ElementName="PersonType", IsNullable=true, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public System.Collections.Generic.List<PersonType> __PersonType;
	
	[System.Runtime.InteropServices.DispIdAttribute(-4)]
	public System.Collections.IEnumerator GetEnumerator() {
		return ((System.Collections.IEnumerator)(this.PersonType.GetEnumerator()));
	}
	
	public void Add(PersonType obj) {
		this.PersonType.Add(obj);
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public PersonType this[int index] {
		get {
			return this.PersonType[index];
		}
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public int Count {
		get {
			return this.PersonType.Count;
		}
	}
	
	public void Clear() {
		this.PersonType.Clear();
	}
	
	public PersonType Remove(int index) {
		PersonType item = this.PersonType[index];
		this.PersonType.Remove(item);
		return item;
	}
	
	public bool Remove(PersonType obj) {
		return this.PersonType.Remove(obj);
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public System.Collections.Generic.List<PersonType> PersonType {
		get {
			if ((this.__PersonType == null)) {
				this.__PersonType = new System.Collections.Generic.List<PersonType>();
			}
			return this.__PersonType;
		}
		set {
			this.__PersonType = value;
		}
	}
	
	[field:NonSerializedAttribute()]
	public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
	
	private void RaisePropertyChanged(string propertyName) {
		if ((this.PropertyChanged != null)) {
			this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
		}
	}
}

/// <summary>
/// Result of a vault status query: a general response plus the vault response, both omitted when
/// null and created on first read.
/// </summary>
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlTypeAttribute(TypeName="VaultStatusQueryResponseType")]
public class VaultStatusQueryResponseType : System.ComponentModel.INotifyPropertyChanged {
	
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(ResponseType), ElementName="Response", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public ResponseType __Response;
	
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(VaultResponseType), ElementName="VaultResponse", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public VaultResponseType __VaultResponse;
	
	[System.Xml.Serialization.XmlIgnore()]
	public ResponseType Response {
		get {
			if ((this.__Response == null)) {
				this.__Response = new ResponseType();
			}
			return this.__Response;
		}
		set {
			this.__Response = value;
		}
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public VaultResponseType VaultResponse {
		get {
			if ((this.__VaultResponse == null)) {
				this.__VaultResponse = new VaultResponseType();
			}
			return this.__VaultResponse;
		}
		set {
			this.__VaultResponse = value;
		}
	}
	
	[field:NonSerializedAttribute()]
	public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
	
	private void RaisePropertyChanged(string propertyName) {
		if ((this.PropertyChanged != null)) {
			this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
		}
	}
}

/// <summary>
/// Result of a vault account request: the general response, the vault account and the merchant,
/// each following the same create-on-read pattern.
/// </summary>
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlTypeAttribute(TypeName="VaultAccountResponseType")]
public class VaultAccountResponseType : System.ComponentModel.INotifyPropertyChanged {
	
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(ResponseType), ElementName="Response", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public ResponseType __Response;
	
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(VaultAccountType), ElementName="VaultAccount", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public VaultAccountType __VaultAccount;
	
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(MerchantType), ElementName="Merchant", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public MerchantType __Merchant;
	
	[System.Xml.Serialization.XmlIgnore()]
	public ResponseType Response {
		get {
			if ((this.__Response == null)) {
				this.__Response = new ResponseType();
			}
			return this.__Response;
		}
		set {
			this.__Response = value;
		}
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public VaultAccountType VaultAccount {
		get {
			if ((this.__VaultAccount == null)) {
				this.__VaultAccount = new VaultAccountType();
			}
			return this.__VaultAccount;
		}
		set {
			this.__VaultAccount = value;
		}
	}
	
	[System.Xml.Serialization.XmlIgnore()]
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
	
	[field:NonSerializedAttribute()]
	public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
	
	private void RaisePropertyChanged(string propertyName) {
		if ((this.PropertyChanged != null)) {
			this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
		}
	}
}

/// <summary>
/// Result of an account query. It combines merchant and company data, the list of services, an
/// active flag and two lists of terminal configurations.
/// </summary>
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlTypeAttribute(TypeName="AccountQueryResponseType")]
public class AccountQueryResponseType : System.ComponentModel.INotifyPropertyChanged {
	
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(ResponseType), ElementName="Response", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public ResponseType __Response;
	
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(MerchantType), ElementName="Merchant", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public MerchantType __Merchant;
	
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(CompanyType), ElementName="Company", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public CompanyType __Company;
	
	/// <summary>
	/// Services is an ArrayOfString wrapper written as one Services element; its item layout is
	/// defined by that wrapper.
	/// </summary>
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(ArrayOfString), ElementName="Services", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public ArrayOfString __Services;
	
	/// <summary>
	/// A bool cannot be null, so presence is tracked separately. XmlSerializer pairs a member with
	/// one named the same plus "Specified", here __ActiveSpecified, and writes Active only while
	/// that flag is true.
	/// </summary>
	[System.Xml.Serialization.XmlElementAttribute(ElementName="Active", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="boolean")]
	public bool __Active;
	
	/// <summary>
	/// XmlIgnore keeps the flag out of the XML; it only decides whether Active is emitted.
	/// </summary>
	[System.Xml.Serialization.XmlIgnore()]
	public bool __ActiveSpecified;
	
	/// <summary>
	/// The credit card and virtual check terminal lists share one wrapper type. Only the element
	/// name tells them apart in the XML.
	/// </summary>
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(ArrayOfGatewayTerminalConfiguration), ElementName="CreditCardTerminalConfigurations", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public ArrayOfGatewayTerminalConfiguration __CreditCardTerminalConfigurations;
	
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(ArrayOfGatewayTerminalConfiguration), ElementName="VirtualCheckTerminalConfigurations", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public ArrayOfGatewayTerminalConfiguration __VirtualCheckTerminalConfigurations;
	
	[System.Xml.Serialization.XmlIgnore()]
	public ResponseType Response {
		get {
			if ((this.__Response == null)) {
				this.__Response = new ResponseType();
			}
			return this.__Response;
		}
		set {
			this.__Response = value;
		}
	}
	
	[System.Xml.Serialization.XmlIgnore()]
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
	
	[System.Xml.Serialization.XmlIgnore()]
	public CompanyType Company {
		get {
			if ((this.__Company == null)) {
				this.__Company = new CompanyType();
			}
			return this.__Company;
		}
		set {
			this.__Company = value;
		}
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public ArrayOfString Services {
		get {
			if ((this.__Services == null)) {
				this.__Services = new ArrayOfString();
			}
			return this.__Services;
		}
		set {
			this.__Services = value;
		}
	}
	
	/// <summary>
	/// The only setter in this class that raises PropertyChanged. It also marks the value as
	/// specified, so any assignment, even false, guarantees Active is written.
	/// </summary>
	[System.Xml.Serialization.XmlIgnore()]
	public bool Active {
		get {
			return this.__Active;
		}
		set {
			this.__Active = value;
			this.__ActiveSpecified = true;
			RaisePropertyChanged("Active");
		}
	}
	
	/// <summary>
	/// Same lazy creation as the other wrapper properties. Reading it adds an empty
	/// CreditCardTerminalConfigurations element to the output.
	/// </summary>
	[System.Xml.Serialization.XmlIgnore()]
	public ArrayOfGatewayTerminalConfiguration CreditCardTerminalConfigurations {
		get {
			if ((this.__CreditCardTerminalConfigurations == null)) {
				this.__CreditCardTerminalConfigurations = new ArrayOfGatewayTerminalConfiguration();
			}
			return this.__CreditCardTerminalConfigurations;
		}
		set {
			this.__CreditCardTerminalConfigurations = value;
		}
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public ArrayOfGatewayTerminalConfiguration VirtualCheckTerminalConfigurations {
		get {
			if ((this.__VirtualCheckTerminalConfigurations == null)) {
				this.__VirtualCheckTerminalConfigurations = new ArrayOfGatewayTerminalConfiguration();
			}
			return this.__VirtualCheckTerminalConfigurations;
		}
		set {
			this.__VirtualCheckTerminalConfigurations = value;
		}
	}
	
	/// <summary>
	/// Because the flag starts true, a new object writes &lt;Active&gt;false&lt;/Active&gt; unless
	/// code clears the flag. The deserializer only sets the flag when it meets the element, so
	/// after reading XML without Active the flag stays true and Active reads false.
	/// </summary>
	public AccountQueryResponseType() {
		this.__ActiveSpecified = true;
	}
	
	[field:NonSerializedAttribute()]
	public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
	
	private void RaisePropertyChanged(string propertyName) {
		if ((this.PropertyChanged != null)) {
			this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
		}
	}
}

/// <summary>
/// List wrapper for gateway terminal configurations. It is used by both terminal lists of the
/// account query result, with each entry written as a GatewayTerminalConfiguration element.
/// </summary>
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlTypeAttribute(TypeName="ArrayOfGatewayTerminalConfiguration")]
public class ArrayOfGatewayTerminalConfiguration : System.ComponentModel.INotifyPropertyChanged {
	
	[System.Xml.Serialization.XmlElementAttribute(Type=typeof(GatewayTerminalConfiguration), ElementName="GatewayTerminalConfiguration", IsNullable=true, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
	public System.Collections.Generic.List<GatewayTerminalConfiguration> __GatewayTerminalConfiguration;
	
	[System.Runtime.InteropServices.DispIdAttribute(-4)]
	public System.Collections.IEnumerator GetEnumerator() {
		return ((System.Collections.IEnumerator)(this.GatewayTerminalConfiguration.GetEnumerator()));
	}
	
	public void Add(GatewayTerminalConfiguration obj) {
		this.GatewayTerminalConfiguration.Add(obj);
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public GatewayTerminalConfiguration this[int index] {
		get {
			return this.GatewayTerminalConfiguration[index];
		}
	}
	
	[System.Xml.Serialization.XmlIgnore()]
	public int Count {
		get {
			return this.GatewayTerminalConfiguration.Count;
		}
	}
	
	public void Clear() {
		this.GatewayTerminalConfiguration.Clear();
	}
	
	/// <summary>
	/// Bad indexes throw before removal. Otherwise the item at index is removed by value and
	/// returned to the caller.
	/// </summary>
	public GatewayTerminalConfiguration Remove(int index) {
		GatewayTerminalConfiguration item = this.GatewayTerminalConfiguration[index];
		this.GatewayTerminalConfiguration.Remove(item);
		return item;
	}
	
	public bool Remove(GatewayTerminalConfiguration obj) {
		return this.GatewayTerminalConfiguration.Remove(obj);
	}
	
	/// <summary>
	/// The list is created on first access by any wrapper member, so a freshly deserialized object
	/// with no entries still reports Count 0.
	/// </summary>
	[System.Xml.Serialization.XmlIgnore()]
	public System.Collections.Generic.List<GatewayTerminalConfiguration> GatewayTerminalConfiguration {
		get {
			if ((this.__GatewayTerminalConfiguration == null)) {
				this.__GatewayTerminalConfiguration = new System.Collections.Generic.List<GatewayTerminalConfiguration>();
			}
			return this.__GatewayTerminalConfiguration;
		}
		set {
			this.__GatewayTerminalConfiguration = value;
		}
	}
	
	[field:NonSerializedAttribute()]
	public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
	
	private void RaisePropertyChanged(string propertyName) {
		if ((this.PropertyChanged != null)) {
			this.PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
		}
	}
}

}

/*
 * Defines two XML shapes for lists of Prenote records. In the response, the root element
 * XMLTransport directly repeats Prenote elements. In the request, the repeated Prenote elements
 * sit three XMLTransport levels deep. The classes that hold records wrap a List<Prenote> field,
 * which XmlSerializer writes as repeated elements with no wrapper, and expose Add, Remove, Clear,
 * Count, an indexer and GetEnumerator, all working through a lazily created list. Every class
 * carries the same lock-free PropertyChanged implementation, kept out of serialization.
 */
using System.Collections;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Xml.Serialization;

namespace EmployeePrenote
{
    /// <summary>
    /// XmlRoot names the document element XMLTransport, so this type can be handed straight to
    /// XmlSerializer to read a response whose Prenote children sit directly under the root.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlRootAttribute("XMLTransport", IsNullable=false)]
    public class EmployeePrenoteResponse : object, System.ComponentModel.INotifyPropertyChanged
    {
        /// <summary>
        /// XmlElement on a list makes each item a sibling Prenote element with no wrapper. An empty
        /// or null list writes no Prenote elements, and reading creates the list and appends items
        /// in document order.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("Prenote", IsNullable = false)]
        public List<Prenote> __Prenote;

        /// <summary>
        /// DispId -4 is the COM standard enumeration member, which lets COM clients iterate. C#
        /// foreach also works through the GetEnumerator pattern. The class does not implement
        /// IEnumerable, so XmlSerializer treats it as an ordinary object and serializes the field
        /// rather than treating the class as a collection.
        /// </summary>
        [DispId(-4)]
        public IEnumerator GetEnumerator()
        {
            return ((IEnumerator)(this.Prenote.GetEnumerator()));
        }

        /// <summary>
        /// Goes through the lazy property, so the first Add creates the list; null is accepted as
        /// an item.
        /// </summary>
        public void Add(Prenote obj)
        {
            this.Prenote.Add(obj);
        }

        /// <summary>
        /// Read-only; throws ArgumentOutOfRangeException when index is below 0 or not below Count.
        /// </summary>
        [XmlIgnore]
        public Prenote this[int index]
        {
            get
            {
                return this.Prenote[index];
            }
        }

        [XmlIgnore]
        public int Count
        {
            get
            {
                // Reading Count on a new object creates the empty list and returns 0.
                return this.Prenote.Count;
            }
        }

        public void Clear()
        {
            // Leaves an empty list in place, so the field stays non-null.
            this.Prenote.Clear();
        }

        /// <summary>
        /// Looks the item up first, so a bad index throws before anything changes. The removal then
        /// goes through List.Remove(obj), which takes out the first element equal to it.
        /// </summary>
        public Prenote Remove(int index)
        {
            Prenote obj = this.Prenote[index];
            this.Prenote.Remove(obj);
            return obj;
        }

        /// <summary>
        /// Returns false when the item is not in the list.
        /// </summary>
        public bool Remove(Prenote obj)
        {
            return this.Prenote.Remove(obj);
        }

        /// <summary>
        /// Returns the live list, so changes made through it are the same ones that Add, Count and
        /// serialization see. Assigning null is allowed, and the next read replaces it with an
        /// empty list.
        /// </summary>
        [XmlIgnore]
        public List<Prenote> Prenote
        {
            get
            {
                if ((__Prenote == null))
                {
                    __Prenote = new System.Collections.Generic.List<Prenote>();
                }
                return __Prenote;
            }
            set
            {
                __Prenote = value;
            }
        }

        #region Property Changed

        /// <summary>
        /// Subscriber storage, excluded from serialization.
        /// </summary>
        [System.NonSerialized]
        private System.ComponentModel.PropertyChangedEventHandler propertyChangedField;
        
        /// <summary>
        /// Lock-free subscription: builds a new delegate from a snapshot and retries whenever
        /// another thread changed the field first.
        /// </summary>
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged
        {
            add
            {
                System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
                System.ComponentModel.PropertyChangedEventHandler tmp;
                do
                {
                    tmp = handler;
                    System.ComponentModel.PropertyChangedEventHandler newValue = ((System.ComponentModel.PropertyChangedEventHandler)(System.Delegate.Combine(tmp, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.propertyChangedField, newValue, tmp);
                }
                while ((object)handler != (object)tmp);
            }
            remove
            {
                System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
                System.ComponentModel.PropertyChangedEventHandler tmp;
                do
                {
                    tmp = handler;
                    System.ComponentModel.PropertyChangedEventHandler newValue = ((System.ComponentModel.PropertyChangedEventHandler)(System.Delegate.Remove(tmp, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.propertyChangedField, newValue, tmp);
                }
                while ((object)handler != (object)tmp);
            }
        }
        
        /// <summary>
        /// Reads the field once so a concurrent unsubscribe cannot leave a null to invoke.
        /// </summary>
        private void RaisePropertyChanged(string propertyName)
        {
            System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
            if ((handler != null))
            {
                handler(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }

        #endregion
    }

    /// <summary>
    /// Outer object of the request. Its XMLTransport child leads through XMLTransportXMLTransport
    /// to XMLTransportXMLTransportXMLTransport, which holds the records.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "XMLTransport")]
    public class EmployeePrenoteRequest : object, System.ComponentModel.INotifyPropertyChanged
    {

        /// <summary>
        /// Omitted from output when null; the getter fills it on first read.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "XMLTransport", IsNullable = false)]
        public XMLTransportXMLTransport __XMLTransport;

        [XmlIgnore]
        public XMLTransportXMLTransport XMLTransport
        {
            get
            {
                // Reading creates the next level, so code can chain
                // XMLTransport.XMLTransport.Add(...) on a new request without null checks.
                if ((__XMLTransport == null))
                {
                    __XMLTransport = new XMLTransportXMLTransport();
                }
                return __XMLTransport;
            }
            set
            {
                __XMLTransport = value;
            }
        }

        #region Property Changed

        /// <summary>
        /// Subscriber storage, excluded from serialization.
        /// </summary>
        [System.NonSerialized]
        private System.ComponentModel.PropertyChangedEventHandler propertyChangedField;
        
        /// <summary>
        /// Same compare-and-swap subscription loop as on EmployeePrenoteResponse.
        /// </summary>
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged
        {
            add
            {
                System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
                System.ComponentModel.PropertyChangedEventHandler tmp;
                do
                {
                    tmp = handler;
                    System.ComponentModel.PropertyChangedEventHandler newValue = ((System.ComponentModel.PropertyChangedEventHandler)(System.Delegate.Combine(tmp, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.propertyChangedField, newValue, tmp);
                }
                while ((object)handler != (object)tmp);
            }
            remove
            {
                System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
                System.ComponentModel.PropertyChangedEventHandler tmp;
                do
                {
                    tmp = handler;
                    System.ComponentModel.PropertyChangedEventHandler newValue = ((System.ComponentModel.PropertyChangedEventHandler)(System.Delegate.Remove(tmp, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.propertyChangedField, newValue, tmp);
                }
                while ((object)handler != (object)tmp);
            }
        }
        
        /// <summary>
        /// Snapshot-then-invoke notification.
        /// </summary>
        private void RaisePropertyChanged(string propertyName)
        {
            System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
            if ((handler != null))
            {
                handler(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }

        #endregion
    }

    /// <summary>
    /// Second wrapper level, carrying only the innermost XMLTransport element.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "XMLTransportXMLTransport")]
    public class XMLTransportXMLTransport : object, System.ComponentModel.INotifyPropertyChanged
    {

        /// <summary>
        /// Left out of output when null; filled on first read by the property below.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName = "XMLTransport", IsNullable = false)]
        public XMLTransportXMLTransportXMLTransport __XMLTransport;

        [XmlIgnore]
        public XMLTransportXMLTransportXMLTransport XMLTransport
        {
            get
            {
                if ((__XMLTransport == null))
                {
                    __XMLTransport = new XMLTransportXMLTransportXMLTransport();
                }
                return __XMLTransport;
            }
            set
            {
                __XMLTransport = value;
            }
        }

        #region Property Changed

        /// <summary>
        /// Subscriber storage, excluded from serialization.
        /// </summary>
        [System.NonSerialized]
        private System.ComponentModel.PropertyChangedEventHandler propertyChangedField;

        /// <summary>
        /// Same lock-free subscription loop as the other classes here.
        /// </summary>
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged
        {
            add
            {
                System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
                System.ComponentModel.PropertyChangedEventHandler tmp;
                do
                {
                    tmp = handler;
                    System.ComponentModel.PropertyChangedEventHandler newValue = ((System.ComponentModel.PropertyChangedEventHandler)(System.Delegate.Combine(tmp, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.propertyChangedField, newValue, tmp);
                }
                while ((object)handler != (object)tmp);
            }
            remove
            {
                System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
                System.ComponentModel.PropertyChangedEventHandler tmp;
                do
                {
                    tmp = handler;
                    System.ComponentModel.PropertyChangedEventHandler newValue = ((System.ComponentModel.PropertyChangedEventHandler)(System.Delegate.Remove(tmp, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.propertyChangedField, newValue, tmp);
                }
                while ((object)handler != (object)tmp);
            }
        }
        
        /// <summary>
        /// Snapshot-then-invoke notification.
        /// </summary>
        private void RaisePropertyChanged(string propertyName)
        {
            System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
            if ((handler != null))
            {
                handler(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }

        #endregion
    }

    /// <summary>
    /// Innermost level, which holds the Prenote list with the same members and behavior as
    /// EmployeePrenoteResponse.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "XMLTransportXMLTransportXMLTransport")]
    public class XMLTransportXMLTransportXMLTransport : object, System.ComponentModel.INotifyPropertyChanged
    {

        /// <summary>
        /// Serialized the same way as the response list: repeated Prenote elements directly inside
        /// this XMLTransport element.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("Prenote", IsNullable = false)]
        public List<Prenote> __Prenote;

        /// <summary>
        /// COM enumeration member, as on EmployeePrenoteResponse; foreach in C# also uses it.
        /// </summary>
        [DispId(-4)]
        public IEnumerator GetEnumerator()
        {
            return ((IEnumerator)(this.Prenote.GetEnumerator()));
        }

        /// <summary>
        /// The first Add creates the list through the lazy property.
        /// </summary>
        public void Add(Prenote obj)
        {
            this.Prenote.Add(obj);
        }

        [XmlIgnore]
        public Prenote this[int index]
        {
            get
            {
                return this.Prenote[index];
            }
        }

        [XmlIgnore]
        public int Count
        {
            get
            {
                return this.Prenote.Count;
            }
        }

        public void Clear()
        {
            this.Prenote.Clear();
        }

        /// <summary>
        /// Throws on a bad index before changing anything, then removes the first element equal to
        /// the looked-up item.
        /// </summary>
        public Prenote Remove(int index)
        {
            Prenote obj = this.Prenote[index];
            this.Prenote.Remove(obj);
            return obj;
        }

        public bool Remove(Prenote obj)
        {
            return this.Prenote.Remove(obj);
        }

        /// <summary>
        /// Returns the live list; a null assigned here is replaced by an empty list on the next
        /// read.
        /// </summary>
        [XmlIgnore]
        public List<Prenote> Prenote
        {
            get
            {
                if ((__Prenote == null))
                {
                    __Prenote = new System.Collections.Generic.List<Prenote>();
                }
                return __Prenote;
            }
            set
            {
                __Prenote = value;
            }
        }

        #region Property Changed

        /// <summary>
        /// Subscriber storage, excluded from serialization.
        /// </summary>
        [System.NonSerialized]
        private System.ComponentModel.PropertyChangedEventHandler propertyChangedField;

        /// <summary>
        /// Same compare-and-swap subscription loop.
        /// </summary>
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged
        {
            add
            {
                System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
                System.ComponentModel.PropertyChangedEventHandler tmp;
                do
                {
                    tmp = handler;
                    System.ComponentModel.PropertyChangedEventHandler newValue = ((System.ComponentModel.PropertyChangedEventHandler)(System.Delegate.Combine(tmp, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.propertyChangedField, newValue, tmp);
                }
                while ((object)handler != (object)tmp);
            }
            remove
            {
                System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
                System.ComponentModel.PropertyChangedEventHandler tmp;
                do
                {
                    tmp = handler;
                    System.ComponentModel.PropertyChangedEventHandler newValue = ((System.ComponentModel.PropertyChangedEventHandler)(System.Delegate.Remove(tmp, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.propertyChangedField, newValue, tmp);
                }
                while ((object)handler != (object)tmp);
            }
        }
        
        /// <summary>
        /// Snapshot-then-invoke notification.
        /// </summary>
        private void RaisePropertyChanged(string propertyName)
        {
            System.ComponentModel.PropertyChangedEventHandler handler = this.propertyChangedField;
            if ((handler != null))
            {
                handler(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }

        #endregion
    }
}

/*
 * Wraps a list of RecurringStatusQueryType entries so that XmlSerializer writes each entry as its
 * own qualified RecurringStatusQueryType element, directly inside the parent and with no wrapper
 * element around them. Only the public __RecurringStatusQueryType field is serialized. Every other
 * member reaches the list through the RecurringStatusQueryType property, whose getter creates an
 * empty list when the field is null. A new or empty object therefore works for Add, Count, Clear
 * and the indexer without a null check. Because IsNullable is true, null entries are allowed and
 * are written as nil elements.
 */
namespace Sage.Exchange
{
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(TypeName="ArrayOfRecurringStatusQueryType")]
    [System.SerializableAttribute()]
    public class ArrayOfRecurringStatusQueryType : System.ComponentModel.INotifyPropertyChanged
    {
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(typeof(RecurringStatusQueryType), ElementName="RecurringStatusQueryType", IsNullable=true, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
        public System.Collections.Generic.List<RecurringStatusQueryType> __RecurringStatusQueryType;
        
        /// <summary>
        /// DispId -4 is the standard COM DISPID_NEWENUM slot, so COM clients can enumerate the
        /// entries with a for-each loop.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(-4)]
        public System.Collections.IEnumerator GetEnumerator() {
            return ((System.Collections.IEnumerator)(this.RecurringStatusQueryType.GetEnumerator()));
        }
        
        public void Add(RecurringStatusQueryType obj) {
            // Adding through the property means that the first Add on a new object creates the
            // list instead of failing on a null field.
            this.RecurringStatusQueryType.Add(obj);
        }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public RecurringStatusQueryType this[int index] {
            get {
                // The indexer is read-only. An index outside 0..Count-1 throws
                // ArgumentOutOfRangeException from the underlying list.
                return this.RecurringStatusQueryType[index];
            }
        }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int Count {
            get {
                return this.RecurringStatusQueryType.Count;
            }
        }
        
        public void Clear() {
            this.RecurringStatusQueryType.Clear();
        }
        /// <summary>
        /// Looks up the entry at index, which throws when index is out of range. It then removes
        /// the first entry equal to that one, which for a duplicate can sit before index, and
        /// returns the looked-up entry.
        /// </summary>
        public RecurringStatusQueryType Remove(int index) {
            RecurringStatusQueryType result = this.RecurringStatusQueryType[index];
            this.RecurringStatusQueryType.Remove(result);
            return result;
        }
        public bool Remove(RecurringStatusQueryType obj) {
            return this.RecurringStatusQueryType.Remove(obj);
        }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public System.Collections.Generic.List<RecurringStatusQueryType> RecurringStatusQueryType {
            // Assigning null is accepted, and the next read replaces it with a new empty list.
            get {
                if ((this.__RecurringStatusQueryType == null)) {
                    this.__RecurringStatusQueryType = new System.Collections.Generic.List<RecurringStatusQueryType>( );
                }
                return this.__RecurringStatusQueryType;
            }
            set {
                this.__RecurringStatusQueryType = value;
            }
        }
        #region INotifyPropertyChanged Members
        /// <summary>
        /// NonSerialized keeps event subscribers out of the binary serialization that
        /// SerializableAttribute enables.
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

using System;
using System.Collections.Generic;
using System.Linq;

using Lucene.Net.Search;

using Sage.Data.Search.Interfaces;

namespace Sage.Data.Search.Selectors
{
    /// <summary>
    /// Selector sort object for applying custom sorting to search results.
    /// </summary>
    public sealed class SelectorSort : ISelectorSort
    {
        /// <summary>
        /// Selector sort object for applying custom sorting to search results.
        /// </summary>
        public SelectorSort() { }

        /// <summary>
        /// Adds new sort field to selector.
        /// Sort criteria can be applied ascending or descending.
        /// </summary>
        /// <param name="field">Field object to use as part of sort criteria.</param>
        /// <param name="descending">Specifies descending sort order if true, ascending by default.</param>
        /// <exception cref="System.ArgumentNullException">Field object cannot be null</exception>
        /// <exception cref="System.ArgumentException">Cannot apply sort to tokenized fields.</exception>
        /// <exception cref="System.ArgumentException">Cannot perform duplicate sorts against a single field.</exception>
        private void Add(IIndexField field, bool descending)
        {
            // A field is accepted only if it is non-null, not analyzed, and not already listed by
            // name. It then sorts as a string on its indexed term.
            if(field == null)
            {
                throw new ArgumentNullException("field");
            }
            // Analyzed fields hold several terms per document, so a string sort has no single
            // value to order by.
            if(field.Analyzed)
            {
                throw new ArgumentException("Cannot apply sort to tokenized fields.");
            }
            // Fields match by name, so two field objects with the same name count as a duplicate.
            if(_sortFields.Any(sf => (sf.Field.Equals(field.Name))))
            {
                throw new ArgumentException("Cannot add multiple sorts for the same field.");
            }
            // Criteria apply in the order added: the first field decides, and later ones only
            // break ties.
            _sortFields.Add(new SortField(field.Name, SortFieldType.STRING, descending));
        }

        /// <summary>
        /// Gets underlying sort object.
        /// </summary>
        /// <returns>Lucene sort object for sorting documents during search execution.</returns>
        private Sort GetSort()
        {
            switch (_sortFields.Count)
            {
                // Null rather than an empty Sort means no custom order, so callers of Order must
                // check for null.
                case 0:		return null;
                case 1:		return new Sort(_sortFields[0]);
                default:	return new Sort(_sortFields.ToArray());
            }
        }

        #region ISelectorSort Members

        /// <summary>
        /// Adds new sort field to selector. Sort criteria is applied in ascending order.
        /// </summary>
        /// <param name="field">Field object to use as part of sort criteria.</param>
        public void Add(IIndexField field)
        {
            Add(field, false);
        }

        /// <summary>
        /// Adds new sort field to selector. Sort criteria is applied in descending order.
        /// </summary>
        /// <param name="field">Field object to use as part of sort criteria.</param>
        public void AddDescending(IIndexField field)
        {
            Add(field, true);
        }

        /// <summary>
        /// Clears selector sort object.
        /// </summary>
        public void Clear()
        {
            _sortFields.Clear();
        }

        /// <summary>
        /// Gets property whose value specifies if the sort object 
        /// contains sort criteria (true), false otherwise.
        /// </summary>
        public bool Empty { get { return (_sortFields.Count == 0); } }

        /// <summary>
        /// Gets underlying selector sort object.
        /// </summary>
        public Sort Order { get { return GetSort(); } }

        #endregion

        private readonly List<SortField> _sortFields = new List<SortField>();
    }
}

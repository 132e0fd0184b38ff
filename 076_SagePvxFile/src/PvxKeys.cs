/*
 * Builds one PvxKeyDefinition per index the file describes, with ordinals matching index
 * positions, and exposes them by position, by name and by enumeration. PvxTable treats position 0
 * as the primary key.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Sage.Pvx.File.Interfaces;
using Sage.Pvx.File.Native;

namespace Sage.Pvx.File
{
    public class PvxKeys : IPvxKeys
    {
        private void Initialize(IPvxBaseFile file, DataColumnCollection columns)
        {
            if (file == null)
            {
                throw new ArgumentNullException("file");
            }
            if (columns == null)
            {
                throw new ArgumentNullException("columns");
            }
            for (var i = 0; i < file.Indexes.Count; i++)
            {
                _keys.Add(new PvxKeyDefinition(file, columns, i, file.Indexes[i]));
            }
        }

        /// <summary>
        /// Field initializers run before the constructor body, so the list exists when Initialize
        /// adds to it.
        /// </summary>
        private IList<PvxKeyDefinition> _keys = new List<PvxKeyDefinition>();

        internal PvxKeys(IPvxBaseFile file, DataColumnCollection columns)
        {
            Initialize(file, columns);
        }

        public IEnumerator<PvxKeyDefinition> GetEnumerator()
        {
            return _keys.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return _keys.GetEnumerator();
        }

        public PvxKeyDefinition this[int index]
        {
            get
            {
                return _keys[index];
            }
        }

        /// <summary>
        /// The requested name is upper-cased but compared case-sensitively, so it matches only
        /// names stored in upper case; no match returns null, and a null name throws.
        /// </summary>
        public PvxKeyDefinition this[string indexName]
        {
            get
            {
                return _keys.Where(k=> string.Equals(k.Name, indexName.ToUpper())).FirstOrDefault();
            }
        }

        public int Count
        {
            get
            {
                return _keys.Count;
            }
        }
    }
}

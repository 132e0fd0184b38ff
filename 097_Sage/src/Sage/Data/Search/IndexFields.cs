using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Lucene.Net.Analysis;
using Lucene.Net.Documents;
using Sage.Data.Search.Interfaces;

namespace Sage.Data.Search
{
    /// <summary>The fields of the index document, by name without case.</summary>
    public sealed class IndexFields : IIndexFields
    {
        private readonly List<IIndexField> _fields = new List<IIndexField>();
        private readonly Analyzer _analyzer;

        public IndexFields(Analyzer analyzer) { _analyzer = analyzer; }

        /// <summary>stored is a Field.Store name (YES, NO), indexed a Field.Index name (ANALYZED, NOT_ANALYZED, NO, ...).</summary>
        public IIndexField Add(string name, string stored = "YES", string indexed = "ANALYZED")
        {
            if (string.IsNullOrEmpty(name))
                throw new ArgumentNullException("name");
            var store = (Field.Store)Enum.Parse(typeof(Field.Store), stored, true);
            var index = (Field.Index)Enum.Parse(typeof(Field.Index), indexed, true);
            return Add(new IndexField(new Field(name.ToLower(), string.Empty, store, index), _analyzer));
        }

        public void Add(IEnumerable<IIndexField> fields)
        {
            foreach (var field in fields)
                Add(field);
        }

        public IIndexField AddKeyed(string name) => Add(name, "YES", "NOT_ANALYZED");

        public IIndexField AddStored(string name) => Add(name, "YES", "NO");

        public IIndexField Add(IIndexField field)
        {
            if (field == null)
                throw new ArgumentNullException("field");
            if (this[field.Name] != null)
                throw new ArgumentException("The field " + field.Name + " is already defined.");
            _fields.Add(field);
            return field;
        }

        public IIndexField Remove(string name)
        {
            var field = this[name];
            if (field != null)
                _fields.Remove(field);
            return field;
        }

        public void Clear() => _fields.Clear();

        public IIndexField this[string fieldName] => _fields.FirstOrDefault(f => f.Name.Equals(fieldName, StringComparison.OrdinalIgnoreCase));

        public IIndexField this[int fieldIndex] => _fields[fieldIndex];

        public int Count => _fields.Count;

        public IEnumerator<IIndexField> GetEnumerator() => _fields.GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
}

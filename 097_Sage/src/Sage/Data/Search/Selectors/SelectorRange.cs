using System;
using Lucene.Net.Search;
using Sage.Data.Search.Interfaces;

namespace Sage.Data.Search.Selectors
{
    /// <summary>A range of terms of one field; a null begin or end term leaves that end open.</summary>
    public sealed class SelectorRange : ISelectorRange
    {
        private string _fieldName;

        public void Clear()
        {
            _fieldName = null;
            BeginTerm = EndTerm = null;
        }

        public void Set(IIndexField field, string beginTerm, string endTerm)
        {
            if (field == null)
                throw new ArgumentNullException("field");
            if (beginTerm == null && endTerm == null)
                throw new ArgumentException("A range needs a begin or an end term.");
            _fieldName = field.Name;
            BeginTerm = beginTerm;
            EndTerm = endTerm;
        }

        public string BeginTerm { get; private set; }

        public bool Empty => _fieldName == null;

        public string EndTerm { get; private set; }

        public bool IncludeBeginTerm { get; set; } = true;

        public bool IncludeEndTerm { get; set; } = true;

        public TermRangeQuery Query => Empty ? null : TermRangeQuery.NewStringRange(_fieldName, BeginTerm, EndTerm, IncludeBeginTerm, IncludeEndTerm);
    }
}

using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Sage.Data.Search.Interfaces;

namespace Sage.Data.Search.Selectors
{
    /// <summary>The entries a selection found, in order.</summary>
    public sealed class SelectorResults : ISelectorResults
    {
        private readonly IList<ISelectorResult> _results;

        public SelectorResults(IList<ISelectorResult> results) { _results = results; }

        public ISelectorResult this[int index] => _results[index];

        public bool Empty => _results.Count == 0;

        public int Count => _results.Count;

        public void Dispose() { }

        public IEnumerator<ISelectorResult> GetEnumerator() => _results.GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>One entry found: its stored field values, document number and score.</summary>
    public sealed class SelectorResult : ISelectorResult
    {
        private readonly Lucene.Net.Documents.Document _document;

        public SelectorResult(int documentId, float score, Lucene.Net.Documents.Document document)
        {
            DocumentId = documentId;
            Score = score;
            _document = document;
            Fields = document.Fields.Select(f => f.Name).ToList();
        }

        public string Value(string fieldName) => _document.Get(fieldName?.ToLower());

        public string Value(int index) => _document.Fields[index].GetStringValue();

        public int Count => Fields.Count;

        public int DocumentId { get; }

        public IList<string> Fields { get; }

        public float Score { get; }

        public IEnumerator<string> GetEnumerator() => _document.Fields.Select(f => f.GetStringValue()).GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
}

using System;
using System.Collections.Generic;
using System.Linq;
using Lucene.Net.Analysis;
using Lucene.Net.Index;
using Lucene.Net.Search;
using Lucene.Net.Util;
using Sage.Data.Search.Interfaces;
using Sage.Data.Search.Selectors;
using Directory = Lucene.Net.Store.Directory;

namespace Sage.Data.Search
{
    /// <summary>
    /// The document of an index: its fields, and the writing and searching of the index store.
    /// Add writes one entry from the fields' current values; writes between BeginUpdate and
    /// EndUpdate share one writer, others open and commit their own.
    /// </summary>
    public sealed class IndexDocument : IIndexDocument
    {
        private readonly Directory _store;
        private readonly Analyzer _analyzer;
        private readonly IndexFields _fields;
        private IndexWriter _writer;
        private int _refCount = 1;

        public IndexDocument(Directory store, Analyzer analyzer)
        {
            _store = store ?? throw new ArgumentNullException("store");
            _analyzer = analyzer;
            _fields = new IndexFields(analyzer);
        }

        private T Write<T>(Func<IndexWriter, T> action)
        {
            if (_writer != null)
                return action(_writer);
            BeginUpdate();
            try { return action(_writer); }
            finally { EndUpdate(); }
        }

        public void Add()
        {
            if (_fields.Count == 0)
                throw new InvalidOperationException("The document has no fields.");
            var document = new Lucene.Net.Documents.Document();
            foreach (var field in _fields)
                document.Add(field.UnderlyingField);
            Write(w => { w.AddDocument(document); return 0; });
        }

        public void AddIndexes(IndexReader reader) => Write(w => { w.AddIndexes(reader); return 0; });

        public ISelectorResults All() => Select(new Selector());

        public IList<string> Analyze(string fieldName)
        {
            var field = _fields[fieldName] ?? throw new ArgumentException("Unknown field " + fieldName);
            return field.Analyze();
        }

        /// <summary>The distinct terms the index holds for a field, in term order.</summary>
        public IList<string> Terms(string fieldName)
        {
            var result = new List<string>();
            if (!DirectoryReader.IndexExists(_store))
                return result;
            using (var reader = DirectoryReader.Open(_store))
            {
                var terms = MultiFields.GetTerms(reader, fieldName?.ToLower());
                if (terms == null)
                    return result;
                var termsEnum = terms.GetEnumerator();
                while (termsEnum.MoveNext())
                    result.Add(termsEnum.Term.Utf8ToString());
            }
            return result;
        }

        public void BeginUpdate()
        {
            if (_writer != null)
                return;
            var config = new IndexWriterConfig(LuceneVersion.LUCENE_48, _analyzer) { OpenMode = OpenMode.CREATE_OR_APPEND };
            _writer = new IndexWriter(_store, config);
        }

        public void CommitChanges() => _writer?.Commit();

        public ISelectorResults Select(ISelector selector)
        {
            if (selector == null)
                throw new ArgumentNullException("selector");
            if (!DirectoryReader.IndexExists(_store))
                return new SelectorResults(new List<ISelectorResult>());
            using (var reader = DirectoryReader.Open(_store))
            {
                var searcher = new IndexSearcher(reader);
                int limit = selector.Limit > 0 ? selector.Limit : Math.Max(1, reader.MaxDoc);
                var sort = selector.Sort.Order;
                TopDocs hits = sort == null ? searcher.Search(selector.Query, limit)
                    : searcher.Search(selector.Query, null, limit, sort, true, false);
                return new SelectorResults(hits.ScoreDocs
                    .Select(hit => (ISelectorResult)new SelectorResult(hit.Doc, hit.Score, searcher.Doc(hit.Doc)))
                    .ToList());
            }
        }

        /// <summary>Deletes the entries the selector finds and returns how many there were.</summary>
        public int Delete(ISelector selector)
        {
            if (selector == null)
                throw new ArgumentNullException("selector");
            int count;
            using (var results = Select(selector))
                count = results.Count;
            if (count > 0)
                Write(w => { w.DeleteDocuments(selector.Query); return 0; });
            return count;
        }

        public bool DeleteAll() => Write(w => { w.DeleteAll(); return true; });

        public void EndUpdate()
        {
            if (_writer == null)
                return;
            try { _writer.Dispose(); }
            finally { _writer = null; }
        }

        public Analyzer Analyzer => _analyzer;

        public int Count
        {
            get
            {
                if (_writer != null)
                    return _writer.NumDocs;
                if (!DirectoryReader.IndexExists(_store))
                    return 0;
                using (var reader = DirectoryReader.Open(_store))
                    return reader.NumDocs;
            }
        }

        public IIndexFields Fields => _fields;

        public bool Updating => _writer != null;

        public int AddRef() => ++_refCount;

        public int ReleaseRef() => _refCount > 0 ? --_refCount : 0;

        public int RefCount => _refCount;

        public void Dispose() => EndUpdate();
    }
}

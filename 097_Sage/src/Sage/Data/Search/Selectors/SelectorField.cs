using System;
using System.Collections.Generic;
using Lucene.Net.Index;
using Lucene.Net.Search;
using Sage.Data.Search.Interfaces;

namespace Sage.Data.Search.Selectors
{
    /// <summary>
    /// The terms selected for one field. Each value added is an alternative; an analyzed value
    /// matches when all its tokens occur, a keyed value matches whole.
    /// </summary>
    public sealed class SelectorField : ISelectorField
    {
        private readonly IIndexField _field;
        private readonly List<Query> _queries = new List<Query>();

        public SelectorField(IIndexField field, string term)
        {
            _field = field ?? throw new ArgumentNullException("field");
            Add(term);
        }

        public void Add(string term)
        {
            if (string.IsNullOrEmpty(term))
                throw new ArgumentNullException("term");
            if (!Analyzed)
            {
                _queries.Add(new TermQuery(new Term(Name, term)));
                return;
            }
            var value = _field.Value;
            IList<string> tokens;
            try
            {
                _field.Value = term;
                tokens = _field.Analyze();
            }
            finally
            {
                _field.Value = value;
            }
            if (tokens.Count == 0)
                return;
            var query = new BooleanQuery();
            foreach (var token in tokens)
                query.Add(new TermQuery(new Term(Name, token)), Occur.MUST);
            _queries.Add(query);
        }

        public string Name => _field.Name;

        public bool Analyzed => _field.Analyzed;

        public Query Query
        {
            get
            {
                switch (_queries.Count)
                {
                    case 0: return null;
                    case 1: return _queries[0];
                    default:
                        var query = new BooleanQuery();
                        foreach (var q in _queries)
                            query.Add(q, Occur.SHOULD);
                        return query;
                }
            }
        }
    }
}

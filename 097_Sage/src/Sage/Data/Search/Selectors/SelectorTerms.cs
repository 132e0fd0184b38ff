using System;
using System.Collections.Generic;
using System.Linq;

using Lucene.Net.Analysis;
using Lucene.Net.QueryParsers.Classic;
using Lucene.Net.Search;
using Lucene.Net.Util;

using Sage.Data.Search;
using Sage.Data.Search.Analysis;
using Sage.Data.Search.Encryption;
using Sage.Data.Search.Interfaces;

namespace Sage.Data.Search.Selectors
{
    /// <summary>
    /// Query selector terms object to apply field selection during search execution.
    /// </summary>
    public sealed class SelectorTerms : ISelectorTerms
    {
        /// <summary>
        /// Query selector terms object to apply field selection during search execution.
        /// </summary>
        public SelectorTerms() { }

        /// <summary>
        /// Generates combined wildcard query.
        /// </summary>
        /// <returns>Combined query for underlying wildcard queries.</returns>
        private Query GenerateWildcardQuery()
        {
            // wildcard query
            switch(_wildcardQueries.Count)
            {
                // Null lets GenerateQuery tell "no free-text terms" apart from an empty boolean
                // query.
                case 0:		return null;
                case 1:		return _wildcardQueries[0];
                default:
                    // Several free-text terms are alternatives. With SHOULD, a document matching
                    // any one of them qualifies.
                    var bq = new BooleanQuery();
                    foreach (var query in _wildcardQueries)
                    {
                        bq.Add(query, Occur.SHOULD);
                    }
                    return bq;
            }
        }

        /// <summary>
        /// Generates query for underlying selector terms object.
        /// </summary>
        /// <returns>Boolean join query for the given field selectors.</returns>
        private Query GenerateQuery()
        {
            var wildcardQuery = GenerateWildcardQuery();
            // The result is (any wildcard query) AND every field query, each part present only if
            // it exists.
            switch(_fields.Count)
            {
                // A selector with no terms at all matches every document rather than none.
                case 0:		return wildcardQuery ?? new MatchAllDocsQuery();
                case 1:		// If wildcard query, join queries; otherwise, return single query.
                {
                    return (wildcardQuery == null
                        ? _fields.FirstOrDefault().Value.Query
                        : new BooleanQuery {
                            {wildcardQuery, Occur.MUST},
                            {_fields.FirstOrDefault().Value.Query, Occur.MUST},
                            });
                }
                default:	// If wildcard query, combine with field queries or simply combine field queries.
                {
                    var query = new BooleanQuery();
                    if(wildcardQuery != null) 
                        query.Add(wildcardQuery, Occur.MUST);

                    // Null field queries are skipped so they add no required clause.
                    foreach (var subQuery in _fields.Values.Select(field => field.Query)
                        .Where(subQuery => subQuery != null))
                    {
                        query.Add(subQuery, Occur.MUST);
                    }

                    return query;
                }
            }
        }    

        #region ISelect Members

        /// <summary>
        /// Adds new term to terms selector as a wildcard term.  Wildcard queries are generated 
        /// from document fields capable of being analyzed/tokenized.  If there are none, 
        /// this query will fail.
        /// </summary>
        /// <param name="document">Document containing fields that are analyzed for new term.</param>
        /// <param name="value">Term to add to wildcard terms query collection.</param>
        /// <exception cref="ArgumentNullException">Document object cannot be null</exception>
        /// <exception cref="ArgumentNullException">Value argument cannot be null or an empty string.</exception>
        /// <exception cref="ArgumentException">No tokenized fields available to create multi-field query.</exception>
        public void Add(IIndexDocument document, string value)
        {
            if(document == null)
            {
                throw new ArgumentNullException("document");
            }
            if(string.IsNullOrEmpty(value))
            {
                throw new ArgumentNullException("value");
            }

            // Captures names for all fields that can be analyzed.
            var fieldNames = (document.Fields.Where(field => field.Analyzed).Select(field => field.Name)).ToList();
            // With no analyzed fields the parser has nothing to search, so this fails before
            // parsing.
            if(fieldNames.Count == 0)
            {
                throw new ArgumentException("No tokenized fields available to create multi-field query.");
            }

            // With AND as the default, every word must match, each in any analyzed field. With the
            // default analyzer, "main st" becomes +(a:main b:main) +(a:street b:street). Lucene's
            // parse errors reach the caller.
            var parser = new MultiFieldQueryParser(Lucene.Net.Util.LuceneVersion.LUCENE_48, fieldNames.ToArray(), 
                document.Analyzer ?? new IndexAnalyzer()) { DefaultOperator = Operator.AND };
            _wildcardQueries.Add(parser.Parse(value));
        }

        /// <summary>
        /// Adds field term to terms selector.
        /// </summary>
        /// <param name="field">Field object to act as a filter.</param>
        /// <param name="value">Term to assocaite with given field (filter value).</param>
        /// <exception cref="ArgumentNullException">Field object cannot be null.</exception>
        /// <exception cref="ArgumentNullException">Value argument cannot be null or an empty string.</exception>
        public void Add(IIndexField field, string value)
        {
            if(field == null)
            {
                throw new ArgumentNullException("field");
            }
            if(String.IsNullOrEmpty(value))
            {
                throw new ArgumentNullException("value");
            }

            ISelectorField result;
            // A value for a field name already present goes to that existing selector, not to a
            // second entry. The field object added first is the one kept.
            if (_fields.TryGetValue(field.Name, out result))
            {
                result.Add(value);
                return;
            }

            // Unable to find existing field, add new one.
            _fields.Add(field.Name, new SelectorField(field, value));
        }

        /// <summary>
        /// Clears selector terms object.
        /// </summary>
        public void Clear()
        {
            _wildcardQueries.Clear();
            _fields.Clear();
        }

        /// <summary>
        /// Gets property whose value specifies if the terms object 
        /// contains field selectors (true), false otherwise.
        /// </summary>
        public bool Empty { get { return (_fields.Count == 0 && _wildcardQueries.Count == 0); } }

        /// <summary>
        /// Gets query for underlying boolean join query using contained selector field objects.
        /// </summary>
        public Query Query { get { return GenerateQuery(); } }

        #endregion

        private readonly Dictionary<string, ISelectorField> _fields = new Dictionary<string, ISelectorField>();
        private readonly List<Query> _wildcardQueries = new List<Query>();
    }
}

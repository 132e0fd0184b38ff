/*
 * Declares a contract for adding string values keyed by an index document or field, clearing them,
 * checking emptiness, and exposing a Lucene query.
 */
using Lucene.Net.Search;

namespace Sage.Data.Search.Interfaces
{
    public interface ISelectorTerms
    {
        #region Public Methods
        void Add(IIndexDocument document, string value);
        void Add(IIndexField field, string value);
        void Clear();
        #endregion

        #region Public Properties
        bool Empty { get; }
        Query Query { get; }
        #endregion
    }
}

using Lucene.Net.Search;

namespace Sage.Data.Search.Interfaces
{
    /// <summary>
    /// SelectorSort.Order is null when no sort criteria exist, leaving the default ordering.
    /// SelectorTerms with no terms queries every document.
    /// </summary>
    public interface ISelector
    {
        /// <summary>
        /// Clears selector terms, range, and sort.
        /// </summary>
        void Clear();

        /// <summary>
        /// Specefies if there are any terms in terms, range, or sort objects.
        /// </summary>
        bool Empty { get; }

        /// <summary>
        /// Maximum number of results (limit) to be returned by selection.
        /// </summary>
        int Limit { get; set; }

        /// <summary>
        /// Gets query for underlying selector term join query.
        /// </summary>
        Query Query { get; }

        /// <summary>
        /// Gets underlying instance of range selector.
        /// </summary>
        ISelectorRange Range { get; }

        /// <summary>
        /// Gets underlying instance of sort selector. Selector sort specifies custom sort only, not the preferred default ordering.
        /// </summary>
        ISelectorSort Sort { get; }

        /// <summary>
        /// Gets underlying instance of term selector.
        /// </summary>
        ISelectorTerms Terms { get; }
    }
}

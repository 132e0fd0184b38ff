using Lucene.Net.Search;

namespace Sage.Data.Search.Interfaces
{
    /// <summary>
    /// SelectorTerms keeps one per field name and routes later values for that name through Add. A
    /// null Query is skipped when several fields are combined.
    /// </summary>
    public interface ISelectorField
    {
        /// <summary>
        /// Adds term to list, used to increase possible matching terms.
        /// </summary>
        /// <param name="term">Term to add to list.</param>
        void Add(string term);

        /// <summary>
        /// Gets name of underlying index field associated with query.
        /// </summary>
        string Name { get; }
        /// <summary>
        /// Gets value to determine if query search pattern can be analyzed (keyworded).
        /// </summary>
        bool Analyzed { get; }

        /// <summary>
        /// Gets underlying boolean query object containing term list.
        /// </summary>
        Query Query { get; }
    }
}

using Lucene.Net.Search;

namespace Sage.Data.Search.Interfaces
{
    /// <summary>
    /// Includes methods and properties for working with a sort selector.
    /// </summary>
    public interface ISelectorSort
    {
        /// <summary>
        /// Adds new sort field to selector, ascending order.
        /// </summary>
        /// <param name="field">Index field for sortable criteria.</param>
        void Add(IIndexField field);
        
        /// <summary>
        /// Adds new sort field to selector, descending order.
        /// </summary>
        /// <param name="field">Index field for sortable criteria.</param>
        void AddDescending(IIndexField field);

        /// <summary>
        /// Clears all sort criteria for current selector instance.
        /// </summary>
        void Clear();

        /// <summary>
        /// Gets value indicating whether the sort selector can apply specific sorting or if it must use default.  
        /// True if no criteria defined, false if custom sort criteria is defined.
        /// </summary>
        bool Empty { get; }

        /// <summary>
        /// Gets underlying sorting.
        /// </summary>
        Sort Order { get; }
    }
}

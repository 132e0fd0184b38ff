using System;
using System.Collections.Generic;

namespace Sage.Data.Search.Interfaces
{
    /// <summary>
    /// Disposable: dispose the results once done reading them. Out-of-range indexes yield null, so
    /// check each item.
    /// </summary>
    public interface ISelectorResults : IDisposable, IEnumerable<ISelectorResult>
    {
        /// <summary>
        /// Indexer for selector results set to locate selector result object
        /// using the specified index which is 0...n-1.  If index outside of 
        /// bounds, method returns null value.
        /// </summary>
        /// <param name="index">Index of current selector object instance.</param>
        /// <returns>Selection result if index is valid, null otherwise.</returns>
        ISelectorResult this[int index] { get; }

        /// <summary>
        /// Gets property value that indicates if current
        /// result set is empty (true), false otherwise.
        /// </summary>
        bool Empty { get; }

        /// <summary>
        /// Gets count of total selections for active session results.
        /// </summary>
        int Count { get; }
    }
}

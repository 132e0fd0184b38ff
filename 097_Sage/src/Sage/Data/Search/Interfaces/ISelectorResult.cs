using System.Collections.Generic;

namespace Sage.Data.Search.Interfaces
{
    /// <summary>
    /// Interface for working with results from query.
    /// </summary>
    public interface ISelectorResult : IEnumerable<string>
    {
        /// <summary>
        /// Locates field value by specified name in results list for current record.
        /// </summary>
        /// <param name="fieldName">Name of field to search on.</param>
        /// <returns>Field value if exists, empty string otherwise.</returns>
        string Value(string fieldName);

        /// <summary>
        /// Locates field value result by specified index in current record.
        /// </summary>
        /// <param name="index">Index of field value to retrieve.</param>
        /// <returns>Field value if index is valid, empty string otherwise.</returns>
        string Value(int index);

        /// <summary>
        /// Gets count of field results in current record.
        /// </summary>
        int Count { get; }

        /// <summary>
        /// Gets unique internal document identifier for results based on specified selection.
        /// Same id as files based on session ident, not the unique project internal identifier.
        /// </summary>
        int DocumentId { get; }

        /// <summary>
        /// Gets list of field names available in results message.
        /// </summary>
        IList<string> Fields { get; }

        /// <summary>
        /// Gets selection relevance score.  Higher score is more accurate.
        /// </summary>
        float Score { get; }
    }
}

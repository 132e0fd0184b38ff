using Sage.Data.Search.Interfaces;

namespace Sage.Data.Search.Interfaces
{
    /// <summary>
    /// Includes methods and properties for working with a terms selector.
    /// </summary>
    public interface ISelectorTerms
    {
        /// <summary>
        /// Adds new wildcard term to select for search session.
        /// </summary>
        /// <param name="document">Document object.</param>
        /// <param name="value">Term value to add.</param>
        void Add(IIndexDocument document, string value);

        /// <summary>
        /// Adds field term to terms selector.
        /// </summary>
        /// <param name="field">Field object parameter.</param>
        /// <param name="value">Value associated with given field.</param>
        void Add(IIndexField field, string value);

        /// <summary>
        /// Clears underlying selector terms dictionary.
        /// </summary>
        void Clear();

        /// <summary>
        /// Gets value indicating whether the terms object contains selector terms (true), false otherwise.
        /// </summary>
        bool Empty { get; }
    }
}

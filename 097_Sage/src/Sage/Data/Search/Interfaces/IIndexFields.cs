using System.Collections.Generic;

namespace Sage.Data.Search.Interfaces
{
    /// <summary>
    /// Interface for working with a list of document fields.
    /// </summary>
    public interface IIndexFields : IEnumerable<IIndexField>
    {
        /// <summary>
        /// Adds new tokenized  field to document.
        /// </summary>
        /// <param name="name">Name of field to add.</param>
        /// <param name="stored">Defines if value should be stored.</param>
        /// <param name="indexed">Defines type of indexing (must be valid and not-empty).</param>
        /// <returns>New index field based on parameter definition.</returns>
        IIndexField Add(string name, string stored = "YES", string indexed = "ANALYZED");
        
        /// <summary>
        /// Adds multiple fields to current document.
        /// </summary>
        /// <param name="fields">List or array of fields to copy into current document.</param>
        void Add(IEnumerable<IIndexField> fields);
        
        /// <summary>
        /// Adds stored keyword field to document.
        /// </summary>
        /// <param name="name">Name of field to add.</param>
        /// <returns>New index field instance for use in document object.</returns>
        IIndexField AddKeyed(string name);

        /// <summary>
        /// Adds a stored string field to the internal field list and returns new instance.
        /// If field is already in list, it is returned instead of duplicate field instance.
        /// </summary>
        /// <param name="name">Name of field to add to list.</param>
        /// <returns>New or existing index field instance; field already in list.</returns>
        IIndexField AddStored(string name);
        
        /// <summary>
        /// Adds a single index field to the collection.
        /// </summary>
        /// <param name="field">Field to add to current document collection.</param>
        /// <returns>Newly added field.</returns>
        IIndexField Add(IIndexField field);

        /// <summary>
        /// Finds instance of index field in document by name and removes it from the collection.
        /// </summary>
        /// <param name="name">Name of field to locate within document.</param>
        /// <returns>Existing field or null if not found.</returns>
        IIndexField Remove(string name);

        /// <summary>
        /// Clears all fields and underlying analyzer instance from current document.
        /// </summary>
        void Clear();

        /// <summary>
        /// Gets the index document field matching the specified name; null if not found. 
        /// </summary>
        /// <param name="fieldName">Name of field to match against.</param>
        IIndexField this[string fieldName] { get; }

        /// <summary>
        /// Gets the index document field matching the specified index; null if not found. 
        /// </summary>
        /// <param name="fieldIndex">Index of field to locate (are integer based).</param>
        IIndexField this[int fieldIndex] { get; }

        /// <summary>
        /// Gets total number of fields contain in field list, zero if empty.
        /// </summary>
        int Count { get; }
    }
}

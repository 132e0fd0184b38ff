using System;
using System.Collections.Generic;

using Lucene.Net.Analysis;
using Lucene.Net.Index;

namespace Sage.Data.Search.Interfaces
{
    /// <summary>
    /// Interface for working with search results for a given search.
    /// </summary>
    public interface IIndexDocument : IDisposable, IRefCount
    {
        /// <summary>
        /// Indexes current document with declared fields.
        /// </summary>
        void Add();

        /// <summary>
        /// Adds documents from specified index to current document.
        /// </summary>
        /// <param name="reader">Index reader to use to pull additional documents from.</param>
        void AddIndexes(IndexReader reader);

        /// <summary>
        /// Retrieves all document search results in single selection.
        /// </summary>
        /// <returns>Selector results based on all existing documents.</returns>
        ISelectorResults All();

        /// <summary>
        /// Tokenizes field and retrieves the resulting list of words.
        /// </summary>
        /// <param name="fieldName">Name of field to retrieve list from.</param>
        /// <returns>List of term values for specified field.</returns>
        IList<string> Analyze(string fieldName);

        /// <summary>
        /// Retrieves entire term list based on specified field.
        /// Duplicates are permitted in list results.
        /// </summary>
        /// <param name="fieldName">Name of field to retrieve list from.</param>
        /// <returns>List of term values for specified field.</returns>
        IList<string> Terms(string fieldName);

        /// <summary>
        /// Begins document indexer update session for processing field content.
        /// </summary>
        void BeginUpdate();

        /// <summary>
        /// Commits changes made to underlying document object index.  Since
        /// changes are not always reflected in document index, this call is
        /// useful for synchronizing in-memory object state with referenced the
        /// document index file data.
        /// </summary>
        void CommitChanges();

        /// <summary>
        /// Executes a selection against the underlying document.
        /// </summary>
        /// <param name="selector">Selector process to execute against document.</param>
        /// <returns>Selection results based on given query selector.</returns>
        ISelectorResults Select(ISelector selector);

        /// <summary>
        /// Executes delete with selector and commits changes to underlying document index.
        /// </summary>
        /// <param name="selector">Selector process to execute against document.</param>
        /// <returns>Total number of removed documents, zero if none deleted.</returns>
        int Delete(ISelector selector);

        /// <summary>
        /// Executes delete to remove all documents in underlying document index
        /// and commits all changes to the underlying document index.
        /// </summary>
        /// <returns>True if objects were deleted, false otherwise.</returns>
        bool DeleteAll();

        /// <summary>
        /// Ends document indexer update session and commits changed to index.
        /// </summary>
        void EndUpdate();

        /// <summary>
        /// Gets the analyzer object used to analyze field content.
        /// </summary>
        Analyzer Analyzer { get; }
        
        /// <summary>
        /// Gets the total number of indexed documents Note: deleted
        /// documents count must not be included to this number.
        /// Return is zero if none currently indexed.
        /// </summary>
        int Count { get; }

        /// <summary>
        /// Gets list of fields for current document.
        /// </summary>
        IIndexFields Fields { get; }

        /// <summary>
        /// Determines if document is in update phase.
        /// </summary>
        bool Updating { get; }
    }
}

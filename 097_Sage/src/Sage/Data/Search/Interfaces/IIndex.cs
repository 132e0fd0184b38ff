using System;
using System.Collections.Generic;

using Lucene.Net.Index;

namespace Sage.Data.Search.Interfaces
{
    /// <summary>
    /// Interface for working with search sessions which act as the primary
    /// interface with search engine.  A search session is a folder on the 
    /// system with an underlying search session file as well as a list of 
    /// document search result files.
    /// </summary>
    public interface IIndex : IDisposable
    {
        /// <summary>
        /// Merges specified source session with underlying session.
        /// </summary>
        /// <param name="index">Index to merge.</param>
        void MergeIndex(IIndex index);

        /// <summary>
        /// Enumerates the result set of field names into corresponding list of field objects.
        /// </summary>
        /// <returns>List of index fields located in specified document.</returns>
        IList<IIndexField> GetFields();
        
        /// <summary>
        /// Gets list of field names available in session search results.
        /// </summary>
        /// <returns>List of field names used in document fields.</returns>
        IList<string> GetFieldNames();

        /// <summary>
        /// Gets underlying analysis object search session instance.
        /// </summary>
        IIndexEngine AnalysisEngine { get; }

        /// <summary>
        /// Gets underlying search session document instance.
        /// </summary>
        IIndexDocument Document { get; }

        /// <summary>
        /// Determines if search session exists on disk.
        /// </summary>
        bool Exists { get; }

        /// <summary>
        /// Gets available files located in search session folder.
        /// </summary>
        IList<string> Files { get; }
        /// <summary>
        /// Gets name of underlying search session folder.
        /// </summary>
        string Folder { get; }

        /// <summary>
        /// Gets underlying search session index reader.
        /// </summary>
        IndexReader Reader { get; }
    }
}

using System.Collections.Generic;

using Lucene.Net.Analysis;
using Lucene.Net.Documents;

namespace Sage.Data.Search.Interfaces
{
    /// <summary>
    /// Interface for individual field in actual search document.
    /// </summary>
    public interface IIndexField
    {
        /// <summary>
        /// Gets the list of keywords from token stream analysis stream.
        /// </summary>
        /// <returns>List of keywords.</returns>
        IList<string> Analyze();

        /// <summary>
        /// Gets if field can be tokenized for analysis.
        /// </summary>
        bool Analyzed { get; }

        /// <summary>
        /// Gets that analyzer object used for field.
        /// </summary>
        Analyzer Analyzer { get; }

        /// <summary>
        /// Gets or sets scoring boost field for search results.
        /// </summary>
        float Boost { get; set; }

        /// <summary>
        /// Gets name of field.
        /// </summary>
        string Name { get; }

        /// <summary>
        /// Gets or sets string value for underlying field.
        /// </summary>
        string Value { get; set; }

        /// <summary>
        /// Gets if string value of field is stored with document.
        /// </summary>
        bool Stored { get; }

        /// <summary>
        /// Gets underlying document field.
        /// </summary>
        Field UnderlyingField { get; }
    }
}

using Lucene.Net.Search;

namespace Sage.Data.Search.Interfaces
{
    /// <summary>
    /// Includes methods and properties for working with field range  selector.
    /// </summary>
    public interface ISelectorRange
    {
        /// <summary>
        /// Clears range selector.
        /// </summary>
        void Clear();

        /// <summary>
        /// Sets range selection for given index field.
        /// </summary>
        /// <param name="field">Field object to select range against.</param>
        /// <param name="beginTerm">Beginning of range string.</param>
        /// <param name="endTerm">Ending of range string.</param>
        void Set(IIndexField field, string beginTerm, string endTerm);

        /// <summary>
        /// Gets value selector indicator for beginning range term.
        /// </summary>
        string BeginTerm { get; }

        /// <summary>
        /// Gets value specifying if range contains any selection value.
        /// </summary>
        bool Empty { get; }

        /// <summary>
        /// Gets value selector indicator for ending range term.
        /// </summary>
        string EndTerm { get; }

        /// <summary>
        /// Gets or sets value specifying if beginning term should be included in range results.
        /// </summary>
        bool IncludeBeginTerm { get; set; }

        /// <summary>
        /// Gets or sets value specifying if ending term should be included in range results.
        /// </summary>
        bool IncludeEndTerm { get; set; }

        /// <summary>
        /// Gets underlying term range query object.
        /// </summary>
        TermRangeQuery Query { get; }
    }
}
